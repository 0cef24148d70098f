/*
 * Runs a typing game on a WPF canvas where jets carrying words fly across a tiled night sky, and
 * typing a jet's word fires a rocket that blows it up. Initialize loads the sound and images,
 * builds a fixed pool of jets with random sprites and directions, and wires the timers. The start
 * timer launches at most one idle jet per tick, the run timer moves every flying jet, and the hit
 * and bomb timers animate the rocket and the explosion. WordTest matches typed words against
 * flying jets, while Move removes and unscores any jet that escapes off the far edge. Clear
 * empties the canvas, so it belongs after Stop and before any reuse.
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

namespace TypingTutor.Controls
{
    public class Jets : GameBase
    {
        /// <summary>
        /// A single explosion image shared by every hit; BombTimer_Tick grows it and hides it
        /// again.
        /// </summary>
        private Image _bombImage;
        /// <summary>
        /// A single rocket shared by all hits; between hits it is parked 75 px above the bottom,
        /// centred horizontally.
        /// </summary>
        private Image _rocketImage;
        /// <summary>
        /// The jet the rocket is currently chasing; HitTimer_Tick stops itself while this is null.
        /// </summary>
        private Jet _hitJet;
        private SoundPlayer _bombPlayer;
        /// <summary>
        /// Sprites whose names contain Left are given to jets with Left set, which enter at the
        /// right edge and fly leftward.
        /// </summary>
        private Uri _jetLeftUri;
        private Uri _jetRightUri;
        private Uri _jet2LeftUri;
        private Uri _jet2RightUri;
        private Uri _jet3LeftUri;
        private Uri _jet3RightUri;
        /// <summary>
        /// A fixed pool that MoveStart recycles, so no more than nine jets are ever in the air at
        /// once.
        /// </summary>
        private Jet[] _jets = new Jet[9];
        /// <summary>
        /// With _runTimerMin, these bound in milliseconds the run-timer interval that SetSpeed
        /// derives from Level; a shorter interval means more movement steps per second.
        /// </summary>
        private int _runTimerMax = 60;  // Max for tick
        private int _runTimerMin = 3;   // Min for tick
        private int _stopTimerMax = 6000;
        /// <summary>
        /// SetSpeed adds the same level-scaled offset used for the run timer to this base to get
        /// the stop-timer interval.
        /// </summary>
        private int _stopTimerMin = 400;
        private List<int> _liveObjects = new();

        /// <summary>
        /// The base fields must be set before Initialize runs, because it draws onto the canvas.
        /// </summary>
        public Jets(Grid grid, Canvas canvas, string[] words)
        {
            _grid = grid;
            _canvas = canvas;
            _gameWords = words;
            Initialize();
        }

        /// <summary>
        /// Returns a fixed WPF path-markup geometry string as this game's caret shape.
        /// </summary>
        public override string CaretData { get; } = "M21,16V14L13,9V3.5A1.5,1.5 0 0,0 11.5,2A1.5,1.5 0 0,0 10,3.5V9L2,14V16L10,13.5V19L8,20.5V22L11.5,21L15,22V20.5L13,19V13.5L21,16Z";

        public override void Initialize()
        {
            _bombPlayer = new SoundPlayer();
            _bombPlayer.SoundLocation = Path.Combine(SoundsDirectory, "Bomb.wav");
            // Load reads the wave file synchronously here, so later Play calls need not wait for
            // loading.
            _bombPlayer.Load();

            _bombImage = new Image { Source = new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "Bomb.png"))), Visibility = Visibility.Hidden };
            _rocketImage = new Image { Source = new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "Rocket.png"))), Visibility = Visibility.Hidden };

            // Load Jet Images from File
            _jetRightUri = new Uri(Path.Combine(ImagesDirectory, "JetRight.png"));
            _jetLeftUri = new Uri(Path.Combine(ImagesDirectory, "JetLeft.png"));
            _jet2RightUri = new Uri(Path.Combine(ImagesDirectory, "Jet2Right.png"));
            _jet2LeftUri = new Uri(Path.Combine(ImagesDirectory, "Jet2Left.png"));
            _jet3RightUri = new Uri(Path.Combine(ImagesDirectory, "Jet3Right.png"));
            _jet3LeftUri = new Uri(Path.Combine(ImagesDirectory, "Jet3Left.png"));

            ImageBrush ib = new(new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "NightSky.png"))))
            {
                // A relative viewport of half the width and half the height repeats the sky image
                // twice in each direction across the canvas.
                ViewportUnits = BrushMappingMode.RelativeToBoundingBox,
                Viewport = new Rect(0, 0, 0.5, 0.5),
                TileMode = TileMode.Tile
            };

            // Load the Background
            _canvas.Background = ib;

            // b1 becomes the label background for left-flying jets and b2 for right-flying ones;
            // each brush is shared by every jet of that direction.
            ImageBrush b1 = new(new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "MissileLeft.png"))))
            {
                Stretch = Stretch.Fill
            };
            ImageBrush b2 = new(new BitmapImage(new Uri(Path.Combine(ImagesDirectory, "MissileRight.png"))))
            {
                Stretch = Stretch.Fill
            };

            // Each jet re-rolls until its sprite number differs from the previous jet's; if jet 0
            // draws 3, jet 1 keeps drawing until it gets something else, though non-adjacent jets
            // may still match.
            int lastnum = -1;
            for (int i = 0; i < _jets.Length; i++)
            {
                int num = GetRandom(0, 5);
                while (num == lastnum)
                    num = GetRandom(0, 5);
                lastnum = num;
                Jet jet = new();
                // Even numbers give right-facing sprites with Left false; odd numbers set Left and
                // pick the matching left-facing sprite.
                if (num == 0)
                {
                    BitmapImage bitmap = new(_jetRightUri);
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b2;
                }
                else if (num == 1)
                {
                    BitmapImage bitmap = new(_jetLeftUri);
                    jet.Left = true;
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b1;
                }
                else if (num == 2)
                {
                    BitmapImage bitmap = new(_jet2RightUri);
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b2;
                }
                else if (num == 3)
                {
                    BitmapImage bitmap = new(_jet2LeftUri);
                    jet.Left = true;
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b1;
                }
                else if (num == 4)
                {
                    BitmapImage bitmap = new(_jet3RightUri);
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b2;
                }
                else if (num == 5)
                {
                    BitmapImage bitmap = new(_jet3LeftUri);
                    jet.Left = true;
                    jet.Image.Source = bitmap;
                    jet.Image.Visibility = Visibility.Hidden;
                    jet.TextBlock.Background = b1;
                }

                jet.TextBlock.Padding = new Thickness(10, 3, 10, 3);
                jet.TextBlock.FontSize = 14;
                jet.TextBlock.Foreground = Brushes.White;
                jet.TextBlock.TextAlignment = TextAlignment.Center;
                jet.TextBlock.MinWidth = 75;
                jet.TextBlock.MinHeight = 25;
                // Both parts stay hidden until MoveStart launches this jet.
                jet.TextBlock.Visibility = Visibility.Hidden;

                _jets[i] = jet;
                _canvas.Children.Add(_jets[i].Image);
                _canvas.Children.Add(_jets[i].TextBlock);
            }
            // Added after every jet, so with equal z-index the rocket and explosion are drawn
            // above the jets.
            _canvas.Children.Add(_rocketImage);
            _canvas.Children.Add(_bombImage);
            ResizeGame();
            SetSpeed();

            // Four seconds separate launches. The run-timer interval set here replaces the one
            // SetSpeed has just computed, and it holds until SetSpeed is called again.
            _startTimer.Interval = TimeSpan.FromMilliseconds(4000);
            _runTimer.Interval = TimeSpan.FromMilliseconds(20);
            _bombTimer.Interval = TimeSpan.FromMilliseconds(1);
            _hitTimer.Interval = TimeSpan.FromMilliseconds(1);

            // Handlers are attached only here, so a second call to Initialize would subscribe each
            // of them twice.
            _startTimer.Tick += StartTimer_Tick;
            _runTimer.Tick += RunTimer_Tick;
            _stopTimer.Tick += StopTimer_Tick;
            _hitTimer.Tick += HitTimer_Tick;
            _bombTimer.Tick += BombTimer_Tick;
        }

        /// <summary>
        /// Each tick lifts the rocket 10 px and snaps it to 85 px right of the target's left edge,
        /// so it tracks the moving jet. Once its top rises above the jet's top plus 60, the jet is
        /// grounded, a 5 px explosion starts at the jet's centre and the rocket returns to its
        /// parking spot. For a jet at top 200 and a rocket starting at 600, it hits on the 35th
        /// tick, at top 250.
        /// </summary>
        private void HitTimer_Tick(object? sender, EventArgs e)
        {
            if (_hitJet == null)
            {
                _hitTimer.Stop();
                return;
            }

            Canvas.SetTop(_rocketImage, Canvas.GetTop(_rocketImage) - 10);
            Canvas.SetLeft(_rocketImage, Canvas.GetLeft(_hitJet.Image) + 85);

            if (Canvas.GetTop(_rocketImage) < Canvas.GetTop(_hitJet.Image) + 60)
            {
                _hitTimer.Stop();
                _hitJet.Image.Visibility = Visibility.Hidden;
                _hitJet.TextBlock.Visibility = Visibility.Hidden;
                _hitJet.IsFlying = false;

                Canvas.SetLeft(_bombImage, Canvas.GetLeft(_hitJet.Image) + _hitJet.Image.ActualWidth / 2);
                Canvas.SetTop(_bombImage, Canvas.GetTop(_hitJet.Image) + _hitJet.Image.ActualHeight / 2);
                _bombImage.Width = 5;
                _bombImage.Height = 5;
                _bombImage.Visibility = Visibility.Visible;
                _bombPlayer.Play();

                Canvas.SetTop(_rocketImage, _canvas.ActualHeight - 75);
                Canvas.SetLeft(_rocketImage, _canvas.ActualWidth / 2 - 10);

                _bombTimer.Start();
            }
        }

        /// <summary>
        /// Growing by 10 while shifting 5 px up and left keeps the explosion centred; from 5 px it
        /// takes 10 ticks (5, 15, … 105) to reach 100 and disappear.
        /// </summary>
        private void BombTimer_Tick(object? sender, EventArgs e)
        {
            _bombImage.Width += 10;
            _bombImage.Height += 10;

            Canvas.SetLeft(_bombImage, Canvas.GetLeft(_bombImage) - 5);
            Canvas.SetTop(_bombImage, Canvas.GetTop(_bombImage) - 5);

            if (_bombImage.Width >= 100)
            {
                _bombTimer.Stop();
                _bombImage.Visibility = Visibility.Hidden;
            }
        }

        private void StopTimer_Tick(object? sender, EventArgs e)
        {
        }

        /// <summary>
        /// Launches at most one idle jet per tick; when all nine are flying, nothing new appears.
        /// </summary>
        private void StartTimer_Tick(object? sender, EventArgs e)
        {
            MoveStart();
        }

        private void RunTimer_Tick(object? sender, EventArgs e)
        {
            Move();
        }

        /// <summary>
        /// The 57 ms range shrinks by 57/360 per level. At Level 0 the run interval is 60 ms and
        /// the stop interval 457 ms; at Level 36 the offset is 51.3, giving 54 ms and 451 ms after
        /// truncation.
        /// </summary>
        public override void SetSpeed()
        {
            double interval = _runTimerMax - _runTimerMin;
            double inttot = interval - interval / 360 * Level;
            int nextinterval = (int)(_runTimerMin + inttot);
            _runTimer.Interval = TimeSpan.FromMilliseconds(nextinterval);

            int nextinterval1 = (int)(_stopTimerMin + inttot);
            _stopTimer.Interval = TimeSpan.FromMilliseconds(nextinterval1);
        }

        public override void Start()
        {
            // Resuming from Pause keeps the score and only resets the start time; any other state
            // begins a fresh score.
            if (GameStatus != GameStatuses.Pause)
                InitializeScore();
            else
                ResetStartTime();

            // Launching straight away shows a jet without waiting four seconds for the first
            // start-timer tick.
            MoveStart();
            _startTimer.Start();
            _runTimer.Start();
            _stopTimer.Stop();
            _rocketImage.Visibility = Visibility.Visible;
            Canvas.SetTop(_rocketImage, _canvas.ActualHeight - 75);
            Canvas.SetLeft(_rocketImage, _canvas.ActualWidth / 2 - 10);

            GameStatus = GameStatuses.Start;
        }

        /// <summary>
        /// Jets stay visible in place; the hit and bomb timers are not stopped, so a rocket already
        /// in flight finishes.
        /// </summary>
        public override void Pause()
        {
            GameStatus = GameStatuses.Pause;
            _startTimer.Stop();
            _runTimer.Stop();
            _stopTimer.Stop();
        }

        /// <summary>
        /// Every jet is grounded and hidden, so the next Start relaunches from the pool.
        /// </summary>
        public override void Stop()
        {
            GameStatus = GameStatuses.Stop;
            Hide();
            _startTimer.Stop();
            _runTimer.Stop();
            _stopTimer.Stop();
        }

        public override void Clear()
        {
            Stop();
            // This also removes the rocket and explosion images, which only Initialize adds back.
            _canvas.Children.Clear();
            _canvas.Background = null;
        }

        /// <summary>
        /// A single random height is chosen for this launch, and the first idle jet in array order
        /// is placed just off its entry edge. Its word is picked at random and its label sits 65 px
        /// below the jet's top. The loop breaks after one launch.
        /// </summary>
        private void MoveStart()
        {
            double pos = GetRandom(10, (int)_canvas.ActualHeight - 200);
            for (int i = 0; i < _jets.Length; i++)
            {
                Jet jet = _jets[i];
                if (!jet.IsFlying)
                {
                    jet.TextBlock.Text = GameWords[GetRandom(0, GameWords.Length - 1)];
                    // Centres the label under the sprite; the Max keeps the offset at 0.5 or more
                    // when the label is wider than the image.
                    double padding = Math.Max(jet.Image.ActualWidth - jet.TextBlock.ActualWidth, 1) / 2;
                    if (!jet.Left)
                    {
                        Canvas.SetLeft(jet.Image, -175);
                        Canvas.SetLeft(jet.TextBlock, -175 + padding);
                    }
                    else
                    {
                        Canvas.SetLeft(jet.Image, _canvas.ActualWidth);
                        Canvas.SetLeft(jet.TextBlock, _canvas.ActualWidth + padding);
                    }
                    Canvas.SetTop(jet.Image, pos);
                    Canvas.SetTop(jet.TextBlock, pos + 6 * 10 + 5);
                    jet.IsFlying = true;
                    // Shorter words fly faster: a three-letter word gets GetRandom(3, 6) px per
                    // tick, while a word of seven or more letters gets GetRandom(1, 2).
                    if (jet.TextBlock.Text.Length <= 3)
                        jet.Speed = GetRandom(3, 6);
                    else if (jet.TextBlock.Text.Length > 3 && jet.TextBlock.Text.Length <= 6)
                        jet.Speed = GetRandom(2, 4);
                    else if (jet.TextBlock.Text.Length > 6)
                        jet.Speed = GetRandom(1, 2);
                    jet.Image.Visibility = Visibility.Visible;
                    jet.TextBlock.Visibility = Visibility.Visible;
                    break;
                }
            }
        }

        public void Move()
        {
            // The game ends at a winning or losing score before any jet moves on this tick.
            if (Score >= WinningScore || Score <= LosingScore)
            {
                Finish();
                return;
            }

            for (int i = 0; i < _jets.Length; i++)
            {
                Jet jet = _jets[i];
                // Each flying jet moves Speed px per run tick, so a speed of 3 at a 20 ms interval
                // is 150 px per second.
                if (jet.IsFlying)
                {
                    if (!jet.Left)
                    {
                        Canvas.SetLeft(jet.Image, Canvas.GetLeft(jet.Image) + jet.Speed);
                        Canvas.SetLeft(jet.TextBlock, Canvas.GetLeft(jet.TextBlock) + jet.Speed);
                        if (Canvas.GetLeft(jet.Image) >= _canvas.ActualWidth)
                        {
                            // IsFlying is cleared before GetWordList runs, so the escaped jet's
                            // word is not in the list passed to ClearText.
                            jet.IsFlying = false;
                            jet.Image.Visibility = Visibility.Hidden;
                            jet.TextBlock.Visibility = Visibility.Hidden;
                            ClearText(jet.TextBlock.Text, GetWordList());
                            UnScore(jet.TextBlock.Text);
                        }
                    }
                    else
                    {
                        Canvas.SetLeft(jet.Image, Canvas.GetLeft(jet.Image) - jet.Speed);
                        Canvas.SetLeft(jet.TextBlock, Canvas.GetLeft(jet.TextBlock) - jet.Speed);
                        // Right-flying jets enter at -175, so this is the matching exit edge for
                        // left-flying jets.
                        if (Canvas.GetLeft(jet.Image) < -175)
                        {
                            jet.IsFlying = false;
                            jet.Image.Visibility = Visibility.Hidden;
                            jet.TextBlock.Visibility = Visibility.Hidden;
                            ClearText(jet.TextBlock.Text, GetWordList());
                            UnScore(jet.TextBlock.Text);
                        }
                    }
                }
            }
        }

        private void Hide()
        {
            for (int i = 0; i < _jets.Length; i++)
            {
                Jet jet = _jets[i];
                jet.IsFlying = false;
                jet.Image.Visibility = Visibility.Hidden;
                jet.TextBlock.Visibility = Visibility.Hidden;
            }
        }

        /// <summary>
        /// Makes visible only the jets that are still flying.
        /// </summary>
        private void Show()
        {
            for (int i = 0; i < _jets.Length; i++)
            {
                Jet jet = _jets[i];
                if (jet.IsFlying)
                {
                    jet.Image.Visibility = Visibility.Visible;
                    jet.TextBlock.Visibility = Visibility.Visible;
                }
            }
        }

        public override async Task Hit(int inti)
        {
            // There is a single rocket and a single target field. A second hit during a rocket's
            // flight redirects that same rocket, so the jet under fire is taken down at once, as
            // it has been scored.
            if (_hitTimer.IsEnabled && _hitJet != _jets[inti])
            {
                _hitJet.Image.Visibility = Visibility.Hidden;
                _hitJet.TextBlock.Visibility = Visibility.Hidden;
                _hitJet.IsFlying = false;
            }
            // inti is an index into _jets, as passed by WordTest.
            _hitJet = _jets[inti];

            // The rocket starts at the canvas bottom under the jet's centre; the first hit-timer
            // tick moves it to the tracking offset.
            Canvas.SetLeft(_rocketImage, Canvas.GetLeft(_hitJet.Image) + _hitJet.Image.ActualWidth / 2);
            Canvas.SetTop(_rocketImage, _canvas.ActualHeight);
            _rocketImage.Visibility = Visibility.Visible;
            _hitTimer.Start();

            // The rocket animation runs on the timer; this delay only holds any awaiting caller
            // for half a second.
            await Task.Delay(500);
        }

        public override void ResizeGame()
        {
        }

        /// <summary>
        /// Returns true when a flying jet carries exactly this word (ordinal, case-sensitive
        /// comparison), and false otherwise.
        /// </summary>
        public override bool WordTest(string word)
        {
            for (int i = 0; i < _jets.Length; i++)
            {
                Jet jet = _jets[i];
                // Only the first flying jet with that exact text, and not already under fire, is
                // hit, so a duplicate word on another jet stays in the air.
                if (jet.IsFlying && !(_hitTimer.IsEnabled && jet == _hitJet) && jet.TextBlock.Text == word)
                {
                    // Hit is not awaited, so the score is added at once while the jet keeps flying
                    // until the rocket reaches it; that is why the check above skips the jet
                    // already under fire.
                    Hit(i);
                    AddScore(jet.TextBlock.Text);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Lists the words of flying jets in array order, keeping duplicates.
        /// </summary>
        public List<string> GetWordList()
        {
            List<string> wordList = new List<string>();
            for (int i = 0; i < _jets.Length; i++)
            {
                if (_jets[i].IsFlying)
                {
                    wordList.Add(_jets[i].TextBlock.Text);
                }
            }
            return wordList;
        }

        /// <summary>
        /// One pooled enemy that pairs a sprite with its word label. Left means it enters from the
        /// right edge and flies leftward, and Speed is in pixels per run tick.
        /// </summary>
        private class Jet
        {
            public Image Image { get; set; } = new();
            public TextBlock TextBlock { get; set; } = new();
            public bool Left { get; set; } = false;
            public bool IsFlying { get; set; }
            public double Speed { get; set; } = 1;
        }
    }
}

/*
 * Runs a typing game in which word-labelled balloons drift down a WPF canvas and the player pops
 * them by typing their words. Initialize builds a fixed pool of balloon images and text blocks on
 * the canvas, and wires the base class timers. The start timer launches one idle balloon per tick,
 * and the run timer moves every launched balloon. WordTest pops a matching balloon and scores it,
 * while a balloon that falls past the bottom is unscored. Start, Pause, Stop and Clear drive the
 * timers and the shared GameStatus, and Move calls Finish once Score leaves the winning or losing
 * range.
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

namespace TypingTutor.Controls;

public class Balloons : GameBase
{
    /// <summary>
    /// Fixed pool that is reused for the whole game, so no more than 20 balloons can be on screen
    /// at once; a slot is live while its IsDropping flag is set.
    /// </summary>
    private readonly Balloon[] _balloons = new Balloon[20];
    /// <summary>
    /// Limits in milliseconds for the run timer interval that SetSpeed scales by Level; a smaller
    /// interval means faster falling.
    /// </summary>
    private readonly int _runTimerMax = 60;
    private readonly int _runTimerMin = 3;
    private readonly int _stopTimerMax = 6000;
    private readonly int _stopTimerMin = 400;

    #region Fields

    private Image _popImage;
    private Balloon _hitBalloon;
    private List<int> _liveObjects = new ();
    private SoundPlayer _popPlayer;

    #endregion

    #region Constructors

    /// <summary>
    /// The canvas and words must be assigned before Initialize, because Initialize adds children to
    /// the canvas and sets its background.
    /// </summary>
    public Balloons(Grid grid, Canvas canvas, string[] words)
    {
        _grid = grid;
        _canvas = canvas;
        _gameWords = words;

        Initialize();
    }

    #endregion

    public override string CaretData => "M13.16,12.74L14,14H12.5C12.35,16.71 12,19.41 11.5,22.08L10.5,21.92C11,19.3 11.34,16.66 11.5,14H10L10.84,12.74C8.64,11.79 7,8.36 7,6A5,5 0 0,1 12,1A5,5 0 0,1 17,6C17,8.36 15.36,11.79 13.16,12.74Z";

    /// <summary>
    /// Loads the pop sound and images, tiles the wall image as the canvas background, fills the
    /// balloon pool, and hooks the timer handlers.
    /// </summary>
    public override void Initialize()
    {
        _popPlayer = new SoundPlayer();
        _popPlayer.SoundLocation = Path.Combine(SoundsDirectory, "Pop.wav");
        _popPlayer.Load();

        BitmapImage bitmapImagePop = new (new Uri(Path.Combine(ImagesDirectory, "Pop.png")));
        _popImage = new Image
                    {
                        Source = bitmapImagePop,
                        Visibility = Visibility.Hidden
                    };

        // Load Balloons Images
        var u1 = new Uri(Path.Combine(ImagesDirectory, "Balloon.png"));
        var u2 = new Uri(Path.Combine(ImagesDirectory, "Balloon2.png"));
        var u3 = new Uri(Path.Combine(ImagesDirectory, "Balloon3.png"));
        var u4 = new Uri(Path.Combine(ImagesDirectory, "Balloon4.png"));
        var u5 = new Uri(Path.Combine(ImagesDirectory, "Balloon5.png"));

        BitmapImage bitmapImage1 = new (u1);
        BitmapImage bitmapImage2 = new (u2);
        BitmapImage bitmapImage3 = new (u3);
        BitmapImage bitmapImage4 = new (u4);
        BitmapImage bitmapImage5 = new (u5);

        // Load background image
        Uri u = new (Path.Combine(ImagesDirectory, "Wall.png"));
        BitmapImage bitmapImage = new (u);

        ImageBrush myBrush = new (bitmapImage);
        myBrush.ViewportUnits = BrushMappingMode.RelativeToBoundingBox;
        // A viewport of half the bounding box in each direction, with FlipXY, tiles the wall image
        // 2 by 2 with mirrored copies.
        myBrush.Viewport = new Rect(0, 0, 0.50, 0.50);
        myBrush.TileMode = TileMode.FlipXY;
        _canvas.Background = myBrush;

        // Holds the previous image index, so that the loop below never gives two neighbouring pool
        // slots the same balloon image.
        int tog = -1;

        for (int i = 0; i < _balloons.Length; i++)
        {
            int rndbaloons = GetRandom(0, 5);

            while (tog == rndbaloons)
            {
                rndbaloons = GetRandom(0, 5);
            }

            Balloon balloon = new ();

            if (rndbaloons == 0)
            {
                balloon.Image.Source = bitmapImage1;
                balloon.TextBlock.Foreground = Brushes.Lime;
            }

            if (rndbaloons == 1)
            {
                balloon.Image.Source = bitmapImage2;
                balloon.TextBlock.Foreground = Brushes.Yellow;
            }

            if (rndbaloons == 2)
            {
                balloon.Image.Source = bitmapImage3;
                balloon.TextBlock.Foreground = Brushes.Gold;
            }

            if (rndbaloons == 3)
            {
                balloon.Image.Source = bitmapImage4;
                balloon.TextBlock.Foreground = Brushes.OrangeRed;
            }

            if (rndbaloons == 4)
            {
                balloon.Image.Source = bitmapImage5;
                balloon.TextBlock.Foreground = Brushes.Aqua;
            }

            tog = rndbaloons;

            balloon.Image.Opacity = 0.7;
            balloon.Image.Visibility = Visibility.Hidden;

            balloon.TextBlock.FontSize = 16;
            // A fixed width with wrapping and centred text keeps long words inside the balloon
            // image.
            balloon.TextBlock.Width = 67;
            balloon.TextBlock.TextWrapping = TextWrapping.Wrap;
            balloon.TextBlock.LineStackingStrategy = LineStackingStrategy.BlockLineHeight;
            balloon.TextBlock.TextAlignment = TextAlignment.Center;
            balloon.TextBlock.Visibility = Visibility.Hidden;
            balloon.TextBlock.Opacity = 0.7;

            _balloons[i] = balloon;

            _canvas.Children.Add(_balloons[i].Image);
            _canvas.Children.Add(_balloons[i].TextBlock);
        }

        // Added after all balloons so that it draws on top of them, since later Canvas children
        // render above earlier ones.
        _canvas.Children.Add(_popImage);

        ResizeGame();

        SetSpeed();

        _startTimer.Interval = TimeSpan.FromMilliseconds(4000);
        // This runs after SetSpeed, so the run interval stays at 40 ms until SetSpeed is called
        // again.
        _runTimer.Interval = TimeSpan.FromMilliseconds(40);
        _hitTimer.Interval = TimeSpan.FromMilliseconds(.01);

        _startTimer.Tick += StartTimer_Tick;
        _runTimer.Tick += RunTimer_Tick;
        _stopTimer.Tick += StopTimer_Tick;
        _hitTimer.Tick += HitTimer_Tick;
    }

    /// <summary>
    /// Grows the pop image by 10 px per tick and moves it up and left by 5 px, so it stays centred.
    /// Starting from 5 px in Hit, it reaches 105 px after 10 ticks, and then the timer stops and
    /// the image is hidden.
    /// </summary>
    private void HitTimer_Tick(object sender, EventArgs e)
    {
        _popImage.Width += 10;
        _popImage.Height += 10;

        Canvas.SetLeft(_popImage, Canvas.GetLeft(_popImage) - 5);
        Canvas.SetTop(_popImage, Canvas.GetTop(_popImage) - 5);

        if (_popImage.Width >= 100)
        {
            _hitTimer.Stop();
            _popImage.Visibility = Visibility.Hidden;
        }
    }

    private void StopTimer_Tick(object sender, EventArgs e)
    {
    }

    private void StartTimer_Tick(object sender, EventArgs e)
    {
        MoveStart();
    }

    private void RunTimer_Tick(object sender, EventArgs e)
    {
        Move();
    }

    /// <summary>
    /// Shrinks both intervals linearly with Level. For example, at Level 36 the portion is 57 -
    /// 57/360*36 = 51.3, which gives a run interval of (int)54.3 = 54 ms and a stop interval of
    /// (int)451.3 = 451 ms. At Level 0 these are 60 ms and 457 ms.
    /// </summary>
    public override void SetSpeed()
    {
        double timerTicks = _runTimerMax - _runTimerMin;
        double portionOfMaxTimerTicks = timerTicks - (timerTicks / 360 * Level);
        int runTickTime = (int)(_runTimerMin + portionOfMaxTimerTicks);
        _runTimer.Interval = TimeSpan.FromMilliseconds(runTickTime);

        int stopTickTime = (int)(_stopTimerMin + portionOfMaxTimerTicks);
        _stopTimer.Interval = TimeSpan.FromMilliseconds(stopTickTime);
    }

    public override void Start()
    {
        // Resuming from a pause keeps the current score and only resets the start time; any other
        // status starts a fresh score.
        if (GameStatus != GameStatuses.Pause)
        {
            InitializeScore();
        }
        else
        {
            ResetStartTime();
        }

        // Launches one balloon at once, so the player does not wait for the first 4-second start
        // tick.
        MoveStart();
        _startTimer.Start();
        _runTimer.Start();
        _stopTimer.Stop();

        GameStatus = GameStatuses.Start;
    }

    public override void Pause()
    {
        GameStatus = GameStatuses.Pause;

        _startTimer.Stop();
        _runTimer.Stop();
        _stopTimer.Stop();
    }

    public override void Stop()
    {
        GameStatus = GameStatuses.Stop;

        _startTimer.Stop();
        _runTimer.Stop();
        _stopTimer.Stop();
        Hide();
    }

    public override void Clear()
    {
        Stop();
        // This also removes the balloon and pop images from the canvas, not only their visibility.
        _canvas.Children.Clear();
        _canvas.Background = null;
    }

    /// <summary>
    /// Launches the first idle balloon in the pool and then breaks, so each call launches at most
    /// one. If all slots are dropping, nothing happens.
    /// </summary>
    private void MoveStart()
    {
        // The x position is drawn 100 px short of the canvas width, so the balloon starts within
        // the visible area.
        double baloonx = GetRandom(0, (int)_canvas.ActualWidth - 100);

        for (int i = 0; i < _balloons.Length; i++)
        {
            Balloon balloon = _balloons[i];

            if (!balloon.IsDropping)
            {
                Canvas.SetLeft(balloon.Image, baloonx);
                Canvas.SetLeft(balloon.TextBlock, baloonx);
                // The text starts 30 px lower than the image and 5 px to its right, so the word
                // appears over the balloon body.
                Canvas.SetTop(balloon.Image, -70);
                Canvas.SetTop(balloon.TextBlock, -40);
                Canvas.SetLeft(balloon.TextBlock, Canvas.GetLeft(balloon.Image) + 5);

                balloon.IsDropping = true;
                balloon.TextBlock.Text = GameWords[GetRandom(0, GameWords.Length - 1)];

                // Shorter words get faster speeds, in pixels per run tick, than longer ones, so
                // they are harder to catch.
                if (balloon.TextBlock.Text.Length <= 3)
                {
                    balloon.Speed = GetRandom(3, 7);
                }
                else if (balloon.TextBlock.Text.Length > 3 && balloon.TextBlock.Text.Length <= 6)
                {
                    balloon.Speed = GetRandom(2, 5);
                }
                else if (balloon.TextBlock.Text.Length > 6)
                {
                    balloon.Speed = GetRandom(1, 3);
                }

                // Sets the initial horizontal drift to 1 or 2 px per tick in either direction.
                int v = GetRandom(0, 4);
                if (v == 0)
                {
                    balloon.SideMove = 1;
                }
                else if (v == 1)
                {
                    balloon.SideMove = 2;
                }
                else if (v == 2)
                {
                    balloon.SideMove = -1;
                }
                else if (v == 3)
                {
                    balloon.SideMove = -2;
                }

                balloon.Image.Visibility = Visibility.Visible;
                balloon.TextBlock.Visibility = Visibility.Visible;
                break;
            }
        }
    }

    /// <summary>
    /// Called on each run timer tick. It checks the score limits first, and otherwise moves each
    /// dropping balloon down by its Speed and sideways by its SideMove.
    /// </summary>
    public void Move()
    {
        if (Score >= WinningScore || Score <= LosingScore)
        {
            Finish();
        }
        else
        {
            for (int i = 0; i < _balloons.Length; i++)
            {
                Balloon balloon = _balloons[i];

                if (balloon.IsDropping)
                {
                    Canvas.SetTop(balloon.Image, Canvas.GetTop(balloon.Image) + balloon.Speed);
                    Canvas.SetTop(balloon.TextBlock, Canvas.GetTop(balloon.TextBlock) + balloon.Speed);

                    // A random roll of 6 occasionally stops a drifting balloon horizontally.
                    int r = GetRandom(0, 30);
                    // Near the left edge (2 px) or the right edge (75 px before the width), the
                    // drift is forced back inward.
                    if (Canvas.GetLeft(balloon.Image) <= 2)
                    {
                        balloon.SideMove = 1;
                    }
                    else if (Canvas.GetLeft(balloon.Image) >= _canvas.ActualWidth - 75)
                    {
                        balloon.SideMove = -1;
                    }
                    else if (r == 6)
                    {
                        if (balloon.SideMove != 0)
                        {
                            balloon.SideMove = 0;
                        }
                        else
                        {
                            balloon.SideMove *= -1;
                        }
                    }

                    Canvas.SetLeft(balloon.Image, Canvas.GetLeft(balloon.Image) + balloon.SideMove);
                    // The text is realigned to the image after the move, so the word follows the
                    // balloon.
                    Canvas.SetLeft(balloon.TextBlock, Canvas.GetLeft(balloon.Image) + 5);

                    // Once the image top passes the canvas height, the balloon is missed. Its slot
                    // is freed before GetWordList runs, so the missed word is not in the list
                    // passed to ClearText, and UnScore then applies the penalty.
                    if (Canvas.GetTop(balloon.Image) > _canvas.ActualHeight)
                    {
                        balloon.IsDropping = false;
                        balloon.Image.Visibility = Visibility.Hidden;
                        balloon.TextBlock.Visibility = Visibility.Hidden;

                        ClearText(balloon.TextBlock.Text, GetWordList());
                        UnScore(balloon.TextBlock.Text);
                    }
                }
            }
        }
    }

    /// <summary>
    /// Frees every slot as well as hiding it, so the next MoveStart can reuse any balloon.
    /// </summary>
    private void Hide()
    {
        for (int i = 0; i < _balloons.Length; i++)
        {
            Balloon balloon = _balloons[i];
            balloon.IsDropping = false;
            balloon.Image.Visibility = Visibility.Hidden;
            balloon.TextBlock.Visibility = Visibility.Hidden;
        }
    }

    private void Show()
    {
        for (int i = 0; i < _balloons.Length; i++)
        {
            Balloon balloon = _balloons[i];
            if (balloon.IsDropping)
            {
                balloon.Image.Visibility = Visibility.Hidden;
                balloon.TextBlock.Visibility = Visibility.Hidden;
            }
        }
    }

    /// <summary>
    /// Pops the balloon at index inti, which must lie within the pool. The pop image is placed with
    /// its top-left corner at the balloon's centre, and HitTimer_Tick then grows it outward. The
    /// final delay only holds back completion of the returned task; the visual effect runs on the
    /// timer.
    /// </summary>
    public override async Task Hit(int inti)
    {
        _hitBalloon = _balloons[inti];
        _hitBalloon.Image.Visibility = Visibility.Hidden;
        _hitBalloon.TextBlock.Visibility = Visibility.Hidden;
        _hitBalloon.IsDropping = false;

        Canvas.SetLeft(_popImage, Canvas.GetLeft(_hitBalloon.Image) + _hitBalloon.Image.ActualWidth / 2);
        Canvas.SetTop(_popImage, Canvas.GetTop(_hitBalloon.Image) + _hitBalloon.Image.ActualHeight / 2);
        _popImage.Width = 5;
        _popImage.Height = 5;

        _popImage.Visibility = Visibility.Visible;

        _popPlayer.Play();
        _hitTimer.Interval = TimeSpan.FromMilliseconds(.1);
        _hitTimer.Start();
        await Task.Delay(500);
    }

    public override void ResizeGame()
    {
    }

    /// <summary>
    /// Compares the typed word exactly with the words on dropping balloons. Only the first match in
    /// pool order is popped and scored, so a duplicate word on another balloon stays on screen.
    /// </summary>
    public override bool WordTest(string word)
    {
        for (int i = 0; i < _balloons.Length; i++)
        {
            Balloon balloon = _balloons[i];
            if (balloon.IsDropping && balloon.TextBlock.Text == word)
            {
                // Hit is not awaited, so scoring and the return happen right away while the pop
                // animation continues.
                _ = Hit(i);
                AddScore(balloon.TextBlock.Text);

                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// Returns the words of the balloons still dropping, in pool order.
    /// </summary>
    public List<string> GetWordList()
    {
        List<string> words = new ();
        for (int i = 0; i < _balloons.Length; i++)
        {
            if (_balloons[i].IsDropping)
            {
                words.Add(_balloons[i].TextBlock.Text);
            }
        }

        return words;
    }

    #region Balloon Class

    /// <summary>
    /// One pooled balloon. Its image and text are positioned separately on the canvas, and Move
    /// keeps them together.
    /// </summary>
    private class Balloon
    {
        #region Properties

        public Image Image { get; set; } = new Image();

        public TextBlock TextBlock { get; set; } = new TextBlock();

        public bool Left { get; set; }

        public bool IsDropping { get; set; }

        /// <summary>
        /// Vertical movement in pixels per run timer tick.
        /// </summary>
        public double Speed { get; set; } = 1;

        /// <summary>
        /// Horizontal movement in pixels per run timer tick; a negative value moves left.
        /// </summary>
        public double SideMove { get; set; }

        #endregion
    }

    #endregion
}

/*
 * Hosts one typing game at a time on this control's grid and canvas. LoadGame turns lesson text
 * into single words, clears the canvas, builds the GameBase subclass that matches the chosen name
 * and relays its GameEvent through the control's own event. Start, Pause, Stop, WordTest, resizing
 * and speed changes are passed to the current game and do nothing, or return false, when none is
 * loaded. GameList pairs each game name with its 64-pixel icon for selection and is filled only at
 * run time.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.Imaging;

using System.ComponentModel;

using System.Threading.Tasks;

using TypingTutor.Utils;

namespace TypingTutor.Controls
{
    /// <summary>
    /// Interaction logic for GameControl.xaml
    /// </summary>
    public partial class GameControl : UserControl
    {
        public event EventHandler<GameEventArgs> GameEvent;
        /// <summary>
        /// Keys and values are the same; InitializeProperties and LoadGame both read names from
        /// here, so the names in GameList match the ones LoadGame compares against.
        /// </summary>
        private Dictionary<string, string> _gameNames = new Dictionary<string, string>()
        { {"Duckling","Duckling"}, {"Invaders","Invaders"}, {"Jets","Jets"}, {"Balloons","Balloons"}};
        
        private List<KeyValuePair<string, BitmapImage>> _gameList = new List<KeyValuePair<string, BitmapImage>>();
        private GameBase _game;

        public GameControl()
        {
            InitializeComponent();
            InitializeProperties();
        }

        public List<KeyValuePair<string, BitmapImage>> GameList
        {
            get { return _gameList; }
        }

        public string[] Words
        {
            get
            {
                return _game == null ? null : _game.Words;
            }
        }

        public GameBase Game
        {
            get { return _game; }
            set { _game = value; }
        }

        public string CaretData
        {
            get
            {
                return _game == null ? "M14,7V9H13V15H14V17H10V15H11V9H10V7H14Z" : _game.CaretData;
            }
        }

        private void InitializeProperties()
        {
            string imagesDirectory = Path.Combine(FileUtils.GetAppPath(), "Games", "Images");
            // In the designer the usage mode is DesignTime, so no bitmaps are loaded and GameList
            // stays empty.
            if (LicenseManager.UsageMode == LicenseUsageMode.Runtime)
            {
                var duck = new BitmapImage(new Uri(Path.Combine(imagesDirectory, "Duck_64.png")));
                this.GameList.Add(new KeyValuePair<string, BitmapImage>(_gameNames["Duckling"], duck));

                var invader = new BitmapImage(new Uri(Path.Combine(imagesDirectory, "Invader_64.png")));
                this.GameList.Add(new KeyValuePair<string, BitmapImage>(_gameNames["Invaders"], invader));

                var jet = new BitmapImage(new Uri(Path.Combine(imagesDirectory, "Jet_64.png")));
                this.GameList.Add(new KeyValuePair<string, BitmapImage>(_gameNames["Jets"], jet));

                var balloon = new BitmapImage(new Uri(Path.Combine(imagesDirectory, "Balloon_64.png")));
                this.GameList.Add(new KeyValuePair<string, BitmapImage>(_gameNames["Balloons"], balloon));
            }
        }

        internal void LoadGame(string game, string lessonText)
        {
            // The old game is cleared before the canvas is emptied and a new game replaces it.
            if (_game != null)
                _game.Clear();

            // Example: "one\r\ntwo\t three" becomes "one two\t three", then "one two  three" after
            // the tab replacement, then "one two three"; RemoveEmptyEntries drops any empty pieces
            // left by runs of spaces that the three collapses did not remove.
            string[] words = lessonText.Replace(Environment.NewLine, " ").Replace("\r\n", " ")
                .Replace('\n', ' ').Replace('\r', ' ').Replace('\t', ' ')
                .Replace("  ", " ").Replace("  ", " ").Replace("  ", " ").Split(new char[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);

            this.canvas.Children.Clear();

            if (game == _gameNames["Duckling"])
                this._game = new Duckling(this.grid, this.canvas, words);
            else if (game == _gameNames["Invaders"])
                this._game = new Invaders(this.grid, this.canvas, words);
            else if (game == _gameNames["Jets"])
                this._game = new Jets(this.grid, this.canvas, words);
            else if (game == _gameNames["Balloons"])
                this._game = new Balloons(this.grid, this.canvas, words);

            // Relaying the game's events lets a host subscribe once on GameControl and keep
            // receiving events after another game is loaded.
            this._game.GameEvent += RaiseGameEvent;

            this.ResizeGame();
        }


        private void RaiseGameEvent(object sender, GameEventArgs e)
        {
            if (GameEvent != null)
                GameEvent(this, e);
        }

        public void Start()
        {
            if (_game != null)
                _game.Start();
        }

        public void Pause()
        {
            if (_game != null)
                _game.Pause();
        }

        public void Stop()
        {
            if (_game != null)
                _game.Stop();
        }

        public bool WordTest(string word)
        {
            // Returns false when no game is loaded.
            return _game != null && _game.WordTest(word);
        }

        public void ResizeGame()
        {
            if (_game != null)
                _game.ResizeGame();
        }

        public async Task ResizeGameAsync()
        {
            if (this._game != null)
            {
                // The caller continues at once; the resize runs 50 ms later on the captured
                // context and uses whichever game is current at that moment.
                await Task.Delay(50);
                _game.ResizeGame();
            }
        }

        public void SetSpeed360(double angle)
        {
            if (_game == null)
                return;

            // The Level setter calls the game's SetSpeed, so the new angle takes effect
            // immediately.
            this._game.Level = angle;
        }

        private void Canvas_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Every size change of the canvas lays out the current game again.
            ResizeGame();
        }
    }
}

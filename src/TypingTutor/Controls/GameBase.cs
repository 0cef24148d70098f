/*
 * Provides the shared state and scoring for the typing games. Subclasses supply the canvas
 * behaviour through the abstract members (Initialize, SetSpeed, Start, Pause, Stop, Clear,
 * ResizeGame, WordTest and Hit). The scoring methods update the counters and raise GameEvent with
 * a GameStatuses value, so a host listens to one event for score changes, text to clear and the
 * final result. Typing rates are measured from _startTime, which InitializeScore or ResetStartTime
 * set. Finish stops the game and compares Score with WinningScore to report Won or Lost.
 */
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Windows;
using TypingTutor.Utils;
using System.Threading.Tasks;
using System.IO;

namespace TypingTutor.Controls
{
    #region GameEventArgs 

    /// <summary>
    /// Payload of GameEvent; RaiseGameEvent fills the status, message, score and word list and
    /// leaves ReturnValue at false.
    /// </summary>
    public class GameEventArgs
    {
        public GameEventArgs(GameStatuses gameStatus, string message = "", int scrore = 0, List<string> wordList = null)
        {
            this.GameStatuse = gameStatus;
            this.Message = message;
            this.Score = scrore;
            this.WordList = wordList;
        }

        public GameStatuses GameStatuse { get; set; }
        public string Message { get; set; }
        public int Score { get; set; }
        public List<string> WordList { get; set; }
        public Boolean ReturnValue { get; set; }
    }

    #endregion

    #region GameBase

    public abstract class GameBase
    {
        #region Declaration

        /// <summary>
        /// Static, so every game draws from a single generator; GetRandom locks around Next because
        /// Random is not thread-safe.
        /// </summary>
        private static readonly Random _random = new Random();
        private readonly object syncLock = new object();

        protected GameStatuses _gameStatus;
        protected Canvas _canvas;
        protected Grid _grid;

        protected string _name;
        protected string[] _gameWords;
        protected string[] _words;

        /// <summary>
        /// Initial level; assigning the field directly does not call SetSpeed, only the Level
        /// setter does.
        /// </summary>
        protected double _level = 90.0;

        /// <summary>
        /// DispatcherTimer ticks on the dispatcher thread, so tick handlers can update the canvas
        /// directly.
        /// </summary>
        protected DispatcherTimer _startTimer = new DispatcherTimer();
        protected DispatcherTimer _runTimer = new DispatcherTimer();
        protected DispatcherTimer _stopTimer = new DispatcherTimer();
        protected DispatcherTimer _hitTimer = new DispatcherTimer();
        protected DispatcherTimer _bombTimer = new DispatcherTimer();

        private TimeSpan _duration;
        private int _score = 0;
        private int _wordCount = 0;
        private int _keyCount = 0;
        private int _wpm = 0;
        private int _kpm = 0;

        /// <summary>
        /// Default marking: +25 per correct word and −10 per miss; Finish declares a win at 500 or
        /// more.
        /// </summary>
        private int _positiveMarking = 25;
        private int _negetiveMarking = 10;
        private int _losingScore = -500;
        private int _winningScore = 500;
        private DateTime _startTime = DateTime.Now;

        public event EventHandler<GameEventArgs> GameEvent;

        #endregion

        #region GetRandom

        /// <summary>
        /// The upper bound is exclusive: GetRandom(0, 4) returns 0, 1, 2 or 3.
        /// </summary>
        public int GetRandom(int min, int max)
        {
            lock (syncLock)
                return _random.Next(min, max);
        }

        #endregion

        #region Properties

        public virtual string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public virtual double Level
        {
            get { return _level; }
            // Every assignment, even of the current value, calls the subclass's SetSpeed to apply
            // the level.
            set { _level = value; SetSpeed(); }
        }

        public virtual GameStatuses GameStatus
        {
            get { return _gameStatus; }
            set { _gameStatus = value; }
        }

        public virtual string[] GameWords
        {
            get { return _gameWords; }
            set { _gameWords = value; }
        }

        public virtual string[] Words
        {
            get { return _words; }
            set { _words = value; }
        }
        
        public virtual TimeSpan Duration
        {
            get { return _duration; }
            set { _duration = value; }
        }

        public virtual int Score
        {
            get { return _score; }
            set { _score = value; }
        }

        public virtual int WordCount
        {
            get { return _wordCount; }
            set { _wordCount = value; }
        }

        public virtual int KeyCount
        {
            get { return _keyCount; }
            set { _keyCount = value; }
        }

        public virtual int WPM
        {
            get { return _wpm; }
            set { _wpm = value; }
        }

        public virtual int KPM
        {
            get { return _kpm; }
            set { _kpm = value; }
        }

        public virtual string CaretData { get { return "M14,7V9H13V15H14V17H10V15H11V9H10V7H14Z"; } }

        public virtual int PositiveMarking
        {
            get { return _positiveMarking; }
            set { _positiveMarking = value; }
        }

        public virtual int NegetiveMarking
        {
            get { return _negetiveMarking; }
            set { _negetiveMarking = value; }
        }

        public virtual int LosingScore
        {
            get { return _losingScore; }
            set { _losingScore = value; }
        }

        public virtual int WinningScore
        {
            get { return _winningScore; }
            set { _winningScore = value; }
        }

        public virtual string ImagesDirectory
        {
            get { return Path.Combine(FileUtils.GetAppPath(), "Games", "Images"); }
        }

        public virtual string SoundsDirectory
        {
            get { return Path.Combine(FileUtils.GetAppPath(), "Games", "Sounds");  }
        }

        #endregion

        #region Abstract Methods

        public abstract void Initialize();
        public abstract void SetSpeed();
        
        public abstract void Start();
        public abstract void Pause();
        public abstract void Stop();
        public abstract void Clear();

        public abstract void ResizeGame();
        public abstract bool WordTest(string word);

        public abstract Task Hit(int index);

        #endregion
       
        #region Score

        public virtual void InitializeScore()
        {
            this.Score = 0;
            this.WordCount = 0;
            this.KeyCount = 0;
            this.WPM = 0;
            this.KPM = 0;

            // Rates are measured from this moment; ResetStartTime restarts the clock and the
            // counters without resetting Score.
            this._startTime = DateTime.Now;

            RaiseGameEvent(GameStatuses.Score, "", this.Score);
        }

        public virtual void ResetStartTime()
        {
            this._startTime = DateTime.Now;
            this.WordCount = 0;
            this.KeyCount = 0;
            this.WPM = 0;
            this.KPM = 0;
        }

        /// <summary>
        /// Example: 10 words with 50 keys in total over 2 minutes gives WPM 5 and KPM 25. Dividing
        /// by the double TotalMinutes is floating-point division, and Convert.ToInt32 rounds the
        /// result to the nearest integer.
        /// </summary>
        public virtual void AddScore(string word)
        {
            this.Score += _positiveMarking;
            this.WordCount += 1;
            this.KeyCount += word.Length;
            this.Duration = DateTime.Now - this._startTime;
            this.WPM = Convert.ToInt32(this.WordCount / this.Duration.TotalMinutes);
            this.KPM = Convert.ToInt32(this.KeyCount / this.Duration.TotalMinutes);

            RaiseGameEvent(GameStatuses.Score, "", this.Score);
        }

        public virtual void UnScore(string word)
        {
            // A miss is not counted, so only Score drops; WordCount, KeyCount and the rates keep
            // their values.
            this.Score -= _negetiveMarking;
            this.Duration = DateTime.Now - this._startTime;

            RaiseGameEvent(GameStatuses.Score, "", this.Score);
        }

        public virtual void ClearText(string word, List<string> wordList = null)
        {
            // The word travels in the Message field with a score of 0, so listeners read Message
            // to know which text to clear.
            RaiseGameEvent(GameStatuses.Clear, word, 0, wordList);
        }

        #endregion

        #region Finish 

        public virtual void Finish()
        {
            // Stop is called before the result is computed and raised.
            this.Stop();

            string msg = "Game finished" + Environment.NewLine;
            Boolean win = false;

            // Only WinningScore decides the result: with the defaults 500 wins and 499 loses, and
            // LosingScore plays no part here.
            if (this.Score >= this.WinningScore)
                win = true;

            if (win)
            {
                this.GameStatus = GameStatuses.Won;
                msg += "You have won the game with " + this.Score + " score";
            }
            else
            {
                this.GameStatus = GameStatuses.Lost;
                msg += "You have lost the game with " + this.Score + " score";
            }

            RaiseGameEvent(this.GameStatus, msg, this.Score);
        }

        #endregion

        protected void RaiseGameEvent(GameStatuses GameStatus, string message = "", int scrore = 0, List<string> wordList = null)
        {
            // Handlers run synchronously on the calling thread, in subscription order, before this
            // method returns.
            if (GameEvent != null)
                GameEvent(this, new GameEventArgs(GameStatus, message, scrore, wordList));
        }
    }

    #endregion
}

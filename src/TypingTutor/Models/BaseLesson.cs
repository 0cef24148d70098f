using System;
using System.ComponentModel;
using System.Text;

namespace TypingTutor.Models
{
    /// <summary>
    /// Base of every lesson: its file name key (LessonName), its display name (LocalName) and the
    /// scoring rules the typing views apply to a finished attempt.
    /// </summary>
    public class BaseLesson : INotifyPropertyChanged
    {
        private string _lessonName = "";
        private string _localName = "";

        public event PropertyChangedEventHandler PropertyChanged;

        public string LessonName
        {
            get => _lessonName;
            set
            {
                _lessonName = value;
                OnPropertyChanged("LessonName");
            }
        }

        public string LocalName
        {
            get => _localName;
            set
            {
                _localName = value;
                OnPropertyChanged("LocalName");
            }
        }

        protected void OnPropertyChanged(string name)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(name));
        }

        /// <summary>
        /// Gross words per minute, a word being five typed characters. 0 when nothing was typed or
        /// no time passed, which the views take as "nothing to record".
        /// </summary>
        public double GetWPM(string typed, TimeSpan duration)
        {
            return Math.Round(GetKPM(typed, duration) / 5d, 2);
        }

        /// <summary>
        /// Typed characters per minute.
        /// </summary>
        public double GetKPM(string typed, TimeSpan duration)
        {
            if (string.IsNullOrEmpty(typed) || duration.TotalMinutes <= 0)
                return 0;
            return Math.Round(typed.Length / duration.TotalMinutes, 2);
        }

        /// <summary>
        /// The share of typed characters that match the source at the same position, 0 to 100.
        /// Characters typed past the end of the source count as wrong.
        /// </summary>
        public double GetAccuracy(string source, string typed)
        {
            if (string.IsNullOrEmpty(typed))
                return 0;
            int errors = 0;
            for (int i = 0; i < typed.Length; i++)
            {
                if (IsError(source, typed, i))
                    errors++;
            }
            return Math.Round(100d * (typed.Length - errors) / typed.Length, 2);
        }

        /// <summary>
        /// The source characters that were typed wrongly, one character per error, so that
        /// ProgressView can charge each to its key and finger.
        /// </summary>
        public string GetErrors(string source, string typed)
        {
            var errors = new StringBuilder();
            for (int i = 0; typed != null && i < typed.Length && i < (source ?? "").Length; i++)
            {
                if (IsError(source, typed, i))
                    errors.Append(source[i]);
            }
            return errors.ToString();
        }

        public override string ToString()
        {
            return LocalName;
        }

        private static bool IsError(string source, string typed, int index)
        {
            return source == null || index >= source.Length || source[index] != typed[index];
        }
    }
}

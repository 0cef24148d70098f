using System;
using System.Collections.Generic;
using System.Linq;

namespace TypingTutor.Utils
{
    /// <summary>
    /// The score of a typed text against its source. Speeds count typed words per minute; net
    /// speed takes the wrong words away first. Accuracy is the share of source characters that
    /// were typed right, so untyped source text counts against it.
    /// </summary>
    public class CompareResult
    {
        public CompareResult(DateTime start, DateTime end, List<CompareItem> items)
            : this(start, end, items.Sum(i => i.WordCount), items.Sum(i => i.Length), items.Sum(i => i.ErrorCount), items.Sum(i => i.Typos), items.Sum(i => i.TargetdWordCount))
        {
            CompareItems = items;
        }

        /// <summary>
        /// words and length are the source's, typedWords the typed text's; errors are wrong words
        /// and typos wrong characters.
        /// </summary>
        public CompareResult(DateTime start, DateTime end, int words, int length, int errors, int typos, int typedWords)
        {
            Duration = end - start;
            Words = typedWords;
            double minutes = Duration.TotalMinutes;
            if (minutes > 0)
            {
                WPM = Math.Round(typedWords / minutes, 2);
                NWPM = Math.Round(Math.Max(0, typedWords - errors) / minutes, 2);
            }
            if (length > 0)
                Accuracy = Math.Max(0, 100d * (length - typos) / length);
        }

        public int Words { get; }
        public double WPM { get; }
        public double NWPM { get; }
        public double Accuracy { get; }
        public TimeSpan Duration { get; }
        public string DurationString => Duration.ToString(@"hh\:mm\:ss");
        public List<CompareItem> CompareItems { get; } = new List<CompareItem>();
    }
}

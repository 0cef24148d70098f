using System;
using TypingTutor.Models;
using Xunit;

namespace TypingTutor.Tests
{
    public class ScoringTests
    {
        private readonly BaseLesson _lesson = new PracticeLesson();

        [Fact]
        public void SpeedCountsFiveCharactersAWordPerMinute()
        {
            var typed = new string('a', 60);
            Assert.Equal(12, _lesson.GetWPM(typed, TimeSpan.FromMinutes(1)));
            Assert.Equal(120, _lesson.GetKPM(typed, TimeSpan.FromSeconds(30)));
            // Nothing typed or no time: 0, which the views take as "nothing to record".
            Assert.Equal(0, _lesson.GetWPM("", TimeSpan.FromMinutes(1)));
            Assert.Equal(0, _lesson.GetKPM(typed, TimeSpan.Zero));
        }

        [Fact]
        public void AccuracyAndErrorsCompareByPosition()
        {
            Assert.Equal(75, _lesson.GetAccuracy("abcd", "abxd"));
            // Characters typed past the source are wrong, but have no source character to report.
            Assert.Equal(50, _lesson.GetAccuracy("ab", "abcd"));
            Assert.Equal(0, _lesson.GetAccuracy("ab", ""));
            Assert.Equal("cd", _lesson.GetErrors("abcde", "abxye"));
            Assert.Equal("", _lesson.GetErrors("ab", "abcd"));
        }
    }
}

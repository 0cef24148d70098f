/*
 * Tests check the behavior UserUtils and LogUtils are expected to have: a user reloaded from
 * storage keeps its type, saved metric lists come back as one averaged entry, metric history is
 * capped, and logging accepts null.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TypingTutor.Utils;
using Xunit;

namespace TypingTutor.Tests
{
    public class UserTests
    {
        [Fact]
        public void UsersAndAveragedMetricsAreSavedAndReadBack()
        {
            UserUtils.AddUser("Ann", UserTypes.User);
            // Clearing the in-memory list makes the lookup depend on what LoadUsers reads back.
            UserUtils.Users.Clear();
            UserUtils.LoadUsers();
            var ann = UserUtils.GetUser("ann");
            Assert.Equal(UserTypes.User, ann.UserType);

            UserUtils.SaveMetrics(ann, new List<double> { 10, 20 }, new List<double> { 50, 100 }, new List<double> { 90, 100 }, 2, new List<string> { "ab", "c" });
            var metric = UserUtils.GetMetrics(ann);
            // The expected averages are (10+20)/2=15, (50+100)/2=75 and (90+100)/2=95, and the
            // error strings "ab" and "c" are joined into "abc".
            Assert.Equal((15d, 75d, 95d, 2, "abc"), (metric.Wpms.Single(), metric.Kpms.Single(), metric.Accuracies.Single(), metric.Retypes.Single(), metric.Erros.Single()));
        }

        [Fact]
        public void MetricsKeepTheNewestHundred()
        {
            var user = new UserItem("Keeper");
            for (int i = 0; i < 101; i++)
                UserUtils.SaveMetrics(user, i, 0, 0, 0, "");
            var wpms = UserUtils.GetMetrics(user).Wpms;
            Assert.Equal(100, wpms.Count);
            // Wpm values 0 through 100 are saved, so dropping the oldest (0) leaves 1 first.
            Assert.Equal(1, wpms.First());
        }

        [Fact]
        public void LogNeverThrowsAndListsItsFiles()
        {
            LogUtils.Log((Exception)null);
            LogUtils.Log(new InvalidOperationException("broken"));
            // The test expects exactly one log file.
            var log = Assert.Single(LogUtils.GetLogs());
            Assert.Contains("broken", File.ReadAllText(log.FullName));
        }
    }
}

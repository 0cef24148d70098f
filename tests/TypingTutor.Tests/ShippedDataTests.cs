/*
 * Checks that the default system course ships with every section loadable and non-empty, and that
 * each kids chapter picture is among the kids images.
 */
using System.Linq;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Xunit;

namespace TypingTutor.Tests
{
    public class ShippedDataTests
    {
        /// <summary>
        /// The course the program selects by default ships, and each section a view opens has a
        /// lesson whose pictures are found.
        /// </summary>
        [Fact]
        public void DefaultSystemCourseLoadsEverySection()
        {
            // This uses the default value of the setting, not its current value, because
            // CourseTests changes SelectedCourse.
            var item = CourseUtils.GetCourseItem((string)Settings.Default.Properties["SelectedCourse"].DefaultValue);
            Assert.Equal(CourseTypes.System, item.Type);

            var course = new Course(item.Name, item.Location, CourseSectionTypes.All);
            // The lesson text must be RTF.
            Assert.StartsWith(@"{\rtf1", Assert.Single(course.LessonsSection.Lessons).LessonText);
            Assert.NotEmpty(Assert.Single(course.LessonsSection.Lessons).PracticeText);
            Assert.NotEmpty(Assert.Single(course.PracticesSection.Lessons).GetChapter());
            Assert.NotEmpty(Assert.Single(course.TestsSection.Lessons).GetChapter());
            Assert.NotEmpty(Assert.Single(course.NumericSection.Lessons).GetChapter());
            Assert.NotEmpty(Assert.Single(course.GamesSection.Lessons).LessonText);
            var images = new KidsResources().ImagesDictionary;
            // Each chapter's image name, in upper case, must be a key of the images dictionary.
            Assert.All(Assert.Single(course.KidsSection.Lessons).Chapters, c => Assert.Contains(c.ImageName.ToUpper(), images.Keys));
        }
    }
}

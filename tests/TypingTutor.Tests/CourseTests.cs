/*
 * Writes courses and single sections to disk and reads them back. CourseUtils must list and find a
 * saved course, the Course constructor must load only the sections it is asked for, and a section
 * save must delete old lesson files, trim names, and skip empty lessons on load. Each test that
 * needs a place of its own gets a new temporary folder from AppData.
 */
using System.IO;
using System.Linq;
using TypingTutor.Models;
using TypingTutor.Properties;
using TypingTutor.Utils;
using Xunit;

namespace TypingTutor.Tests
{
    public class CourseTests
    {
        /// <summary>
        /// Builds a course with one lesson each in the lessons, practices and tests sections, so a
        /// round trip can check every field that was set.
        /// </summary>
        private static Course NewCourse(string name)
        {
            var course = new Course { CourseName = name, LocalName = "Local " + name, CourseLanguage = "French", CourseFont = "Arial", CourseFontSize = 20 };
            course.LessonsSection.Lessons.Add(new BasicLesson { LessonName = "Home", LocalName = "Home row", LessonText = @"{\rtf1 asdf}", PracticeText = "asdf jkl;" });
            course.PracticesSection.Lessons.Add(new PracticeLesson { LessonName = "P1", Chapters = { "one", "two" } });
            course.TestsSection.Lessons.Add(new TestLesson { LessonName = "T1", Chapters = { "passage" } });
            return course;
        }

        [Fact]
        public void SavedCourseIsListedSelectedAndLoadedBack()
        {
            NewCourse("Saved Course").Save();

            // The list is read again after saving so that it includes the new course as a User
            // course.
            CourseUtils.LoadCourseList();
            var item = CourseUtils.GetCourseItem("Saved Course");
            Assert.Equal((CourseTypes.User, "French", "Local Saved Course"), (item.Type, item.Language, item.LocalName));
            // SelectedCourse is looked up by the name in the setting, and it returns the same item
            // object.
            Settings.Default.SelectedCourse = "Saved Course";
            Assert.Same(item, CourseUtils.SelectedCourse);
            // The name check ignores case: "saved course" matches "Saved Course".
            Assert.True(CourseUtils.IsNameExists("saved course"));

            var course = new Course(item.Name, item.Location, CourseSectionTypes.All);
            Assert.Equal(("Arial", 20), (course.CourseFont, course.CourseFontSize));
            var lesson = Assert.Single(course.LessonsSection.Lessons);
            Assert.Equal((@"{\rtf1 asdf}", "asdf jkl;", "Home row"), (lesson.LessonText, lesson.PracticeText, lesson.LocalName));
            Assert.Equal(new[] { "one", "two" }, Assert.Single(course.PracticesSection.Lessons).Chapters);
            Assert.Equal("passage", Assert.Single(course.TestsSection.Lessons).GetChapter());
            // Test lessons are stored as <LessonName>.lesson under the Tests folder of the course
            // location.
            Assert.True(File.Exists(Path.Combine(item.Location, "Tests", "T1.lesson")));

            // A view loads only its own section.
            var tests = new Course(item.Name, item.Location, CourseSectionTypes.Tests);
            // The lessons section is empty only because Tests alone was asked for.
            Assert.Empty(tests.LessonsSection.Lessons);
            Assert.Single(tests.TestsSection.Lessons);
        }

        [Fact]
        public void ExportedCourseImportsFromItsCourseFile()
        {
            var folder = AppData.NewFolder();
            // Export writes a subfolder named after the course that holds Course.course, and
            // loading from that file gives back the same content.
            NewCourse("Exported").Export(folder);

            var course = new Course("Exported", Path.Combine(folder, "Exported", "Course.course"), CourseSectionTypes.All);
            Assert.Equal("Local Exported", course.LocalName);
            Assert.Equal("Home", Assert.Single(course.LessonsSection.Lessons).LessonName);
        }

        [Fact]
        public void SectionSaveDeletesRemovedLessonsAndLoadSkipsEmptyOnes()
        {
            var folder = AppData.NewFolder();
            var section = new PracticesSection();
            section.Lessons.Add(new PracticeLesson { LessonName = "A", Chapters = { "a" } });
            section.Lessons.Add(new PracticeLesson { LessonName = "B", Chapters = { "b" } });
            // Its only chapter is whitespace, so this lesson is expected to be skipped when the
            // section is loaded.
            section.Lessons.Add(new PracticeLesson { LessonName = "Empty", Chapters = { " " } });
            section.Lessons.Add(new PracticeLesson { LessonName = " C ", Chapters = { "c" } });
            section.Save(folder);
            // The second save must delete A.lesson, because A is no longer in the list.
            section.Lessons.RemoveAt(0);
            section.Save(folder);

            Assert.False(File.Exists(Path.Combine(folder, "Practices", "A.lesson")));
            // Only B and C are loaded back: Empty is skipped, and " C " comes back as "C".
            Assert.Equal(new[] { "B", "C" }, new PracticesSection(folder).Lessons.Select(lesson => lesson.LessonName));

            // A name typed with spaces is saved under the trimmed name, and that file is kept.
            var games = new GamesSection();
            // Game lessons follow the same trimming: " Words " is saved and read back as the file
            // Words.
            games.Lessons.Add(new GameLesson { LessonName = " Words ", LessonText = "cat dog" });
            games.Save(folder);
            Assert.Equal("cat dog", Assert.Single(new GamesSection(folder).Lessons).LessonText);
        }
    }
}

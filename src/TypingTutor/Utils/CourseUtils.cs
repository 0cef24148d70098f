using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using TypingTutor.Models;
using TypingTutor.Properties;

namespace TypingTutor.Utils
{
    /// <summary>
    /// The courses found on disk: system courses in the program's Courses folder, then user
    /// courses in the app-data Courses folder. A course is a folder holding Course.course.
    /// </summary>
    public static class CourseUtils
    {
        private static List<CourseItem> _courses;

        public static List<CourseItem> Courses
        {
            get
            {
                if (_courses == null)
                    LoadCourseList();
                return _courses;
            }
        }

        /// <summary>
        /// Follows Settings.SelectedCourse; null when no course has that name.
        /// </summary>
        public static CourseItem SelectedCourse => GetCourseItem(Settings.Default.SelectedCourse);

        public static void LoadCourseList()
        {
            var courses = new List<CourseItem>();
            AddCourses(courses, Path.Combine(FileUtils.GetAppPath(), "Courses"), CourseTypes.System);
            AddCourses(courses, Path.Combine(FileUtils.GetAppDataPath(), "Courses"), CourseTypes.User);
            _courses = courses;
        }

        public static CourseItem GetCourseItem(string name)
        {
            return Courses.FirstOrDefault(c => c.Name == name);
        }

        /// <summary>
        /// Case-insensitive, because course names are folder names.
        /// </summary>
        public static bool IsNameExists(string name)
        {
            return Courses.Any(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase));
        }

        private static void AddCourses(List<CourseItem> courses, string path, CourseTypes type)
        {
            if (!Directory.Exists(path))
                return;
            foreach (var dir in Directory.GetDirectories(path).OrderBy(d => d))
            {
                try
                {
                    if (!File.Exists(Path.Combine(dir, Course.CourseFileName)))
                        continue;
                    var name = Path.GetFileName(dir);
                    var course = new Course(name, dir, CourseSectionTypes.None);
                    // A user course named like a system course is left out of the list.
                    if (!courses.Any(c => string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)))
                        courses.Add(new CourseItem(name, course.LocalName, course.CourseLanguage, dir, type));
                }
                catch (Exception ex)
                {
                    LogUtils.Log(ex);
                }
            }
        }
    }
}

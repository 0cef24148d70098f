using System;
using System.IO;
using System.Xml;
using TypingTutor.Utils;

namespace TypingTutor.Models
{
    /// <summary>
    /// Who owns a course: system courses ship in the program's Courses folder and cannot be
    /// deleted, user courses live in the app-data Courses folder.
    /// </summary>
    public enum CourseTypes
    {
        System,
        User
    }

    /// <summary>
    /// Which sections a Course loads; None reads only Course.course.
    /// </summary>
    public enum CourseSectionTypes
    {
        None,
        All,
        Lesson,
        Practice,
        Tests,
        Numeric,
        Kids
    }

    /// <summary>
    /// A course folder: Course.course (root "course" with the elements name, local_name, language,
    /// font and font_size) and one file and folder per section: Lessons, Practices, Tests, Games,
    /// Kids and Numerics. A section that is not loaded, or has no section file, stays empty.
    /// </summary>
    public partial class Course
    {
        public const string CourseFileName = "Course.course";

        /// <summary>
        /// A new, empty course.
        /// </summary>
        public Course()
        {
        }

        /// <summary>
        /// path is the course folder or its Course.course file. The course name comes from the
        /// file, or from name when the file has none.
        /// </summary>
        public Course(string name, string path, CourseSectionTypes sections)
        {
            if (File.Exists(path))
                path = Path.GetDirectoryName(path);

            XmlDocument document = new();
            document.Load(Path.Combine(path, CourseFileName));
            var root = document.SelectSingleNode("course");
            CourseName = GetValue(root, "name", name);
            LocalName = GetValue(root, "local_name", CourseName);
            CourseLanguage = GetValue(root, "language", CourseLanguage);
            CourseFont = GetValue(root, "font", CourseFont);
            if (int.TryParse(GetValue(root, "font_size", ""), out int fontSize))
                CourseFontSize = fontSize;

            bool all = sections == CourseSectionTypes.All;
            if ((all || sections == CourseSectionTypes.Lesson) && HasSection(path, "Lessons"))
                LessonsSection = new BasicSection(path);
            if ((all || sections == CourseSectionTypes.Practice) && HasSection(path, "Practices"))
                PracticesSection = new PracticesSection(path);
            if ((all || sections == CourseSectionTypes.Tests) && HasSection(path, "Tests"))
                TestsSection = new TestsSection(path);
            if ((all || sections == CourseSectionTypes.Numeric) && HasSection(path, "Numerics"))
                NumericSection = new NumericSection(path);
            if (all || sections == CourseSectionTypes.Kids)
                KidsSection = new KidsSection(path);
            if (all && HasSection(path, "Games"))
                GamesSection = new GamesSection(path);
        }

        public string CourseName { get; set; } = "";
        public string LocalName { get; set; } = "";
        /// <summary>
        /// The language's English name, as LanguageItem.Name.
        /// </summary>
        public string CourseLanguage { get; set; } = "English";
        public string CourseFont { get; set; } = "Segoe UI";
        public int CourseFontSize { get; set; } = 24;
        public CourseTypes CourseType { get; set; } = CourseTypes.User;

        public BasicSection LessonsSection { get; set; } = new();
        public PracticesSection PracticesSection { get; set; } = new();
        public TestsSection TestsSection { get; set; } = new();
        public GamesSection GamesSection { get; set; } = new();
        public KidsSection KidsSection { get; set; } = new();
        public NumericSection NumericSection { get; set; } = new();

        /// <summary>
        /// Courses/&lt;CourseName&gt; in the program folder for system courses, in the app-data folder
        /// for user courses.
        /// </summary>
        public string GetCoursePath()
        {
            var root = CourseType == CourseTypes.System ? FileUtils.GetAppPath() : FileUtils.GetAppDataPath();
            return Path.Combine(root, "Courses", CourseName);
        }

        public void Save()
        {
            SaveTo(GetCoursePath());
        }

        /// <summary>
        /// Writes the course to &lt;folder&gt;/&lt;CourseName&gt;, a folder that Import reads back.
        /// </summary>
        public void Export(string folder)
        {
            SaveTo(Path.Combine(folder, CourseName));
        }

        private void SaveTo(string path)
        {
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);

            XmlDocument document = new();
            document.AppendChild(document.CreateXmlDeclaration("1.0", "UTF-8", null));
            var root = document.CreateElement("course");
            document.AppendChild(root);
            AddValue(root, "name", CourseName);
            AddValue(root, "local_name", LocalName);
            AddValue(root, "language", CourseLanguage);
            AddValue(root, "font", CourseFont);
            AddValue(root, "font_size", CourseFontSize.ToString());

            LessonsSection.Save(path);
            PracticesSection.Save(path);
            TestsSection.Save(path);
            GamesSection.Save(path);
            KidsSection.Save(path);
            NumericSection.Save(path);
            document.Save(Path.Combine(path, CourseFileName));
        }

        private static bool HasSection(string path, string name)
        {
            return File.Exists(Path.Combine(path, name + ".section"));
        }

        private static string GetValue(XmlNode root, string name, string defaultValue)
        {
            var node = root?.SelectSingleNode(name);
            return node != null ? node.InnerText : defaultValue;
        }

        private static void AddValue(XmlElement root, string name, string value)
        {
            var element = root.OwnerDocument.CreateElement(name);
            element.InnerText = value ?? "";
            root.AppendChild(element);
        }
    }
}

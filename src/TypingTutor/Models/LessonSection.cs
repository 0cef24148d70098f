using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    /// <summary>
    /// What the Lessons, Practices and Tests sections share, in the pattern of NumericSection:
    /// "&lt;Name&gt;.section" lists the lessons (root "lessons"), and the lesson files are in the
    /// "&lt;Name&gt;" folder of the course.
    /// </summary>
    public abstract class LessonSection<T> : BaseSection where T : BaseLesson
    {
        private ObservableCollection<T> _lessons = new();

        protected abstract string Name { get; }

        public ObservableCollection<T> Lessons
        {
            get => _lessons;
            set
            {
                _lessons = value;
                OnPropertyChanged("Lessons");
            }
        }

        /// <summary>
        /// Exact, case-sensitive match against the trimmed names Save uses for file names.
        /// </summary>
        public bool IsLessonExists(string lessonName)
        {
            foreach (var item in Lessons)
            {
                if (item.LessonName?.Trim() == lessonName)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Throws if the section file is missing. Lessons whose file held nothing are left out, so
        /// the next Save deletes their files.
        /// </summary>
        protected void Load(string dirPath)
        {
            XmlDocument document = new();
            document.Load(Path.Combine(dirPath, Name + ".section"));
            var lessonsNode = document.SelectSingleNode("lessons");
            if (lessonsNode == null)
                return;
            foreach (XmlNode lessonNode in lessonsNode.ChildNodes)
            {
                if (lessonNode.NodeType != XmlNodeType.Element)
                    continue;
                var lesson = LoadLesson(lessonNode, dirPath);
                if (lesson != null)
                    Lessons.Add(lesson);
            }
        }

        /// <summary>
        /// Writes the lesson files, deletes the files of the folder that are no lesson, and writes
        /// the section file last.
        /// </summary>
        public void Save(string coursePath)
        {
            XmlDocument document = new();
            document.AppendChild(document.CreateXmlDeclaration("1.0", "UTF-8", null));
            var lessonsNode = document.CreateElement("lessons");
            document.AppendChild(lessonsNode);

            foreach (var lesson in Lessons)
                lessonsNode.AppendChild(SaveLesson(lesson, document, coursePath));

            var cPath = Path.Combine(coursePath, Name);
            if (Directory.Exists(cPath))
            {
                foreach (var file in Directory.GetFiles(cPath))
                {
                    if (!IsLessonExists(Path.GetFileNameWithoutExtension(file)))
                        File.Delete(file);
                }
            }

            document.Save(Path.Combine(coursePath, Name + ".section"));
        }

        /// <summary>
        /// Reads one lesson entry and its file; null when the file held nothing.
        /// </summary>
        protected abstract T LoadLesson(XmlNode lessonNode, string dirPath);

        /// <summary>
        /// Writes the lesson file and returns the lesson's entry for the section file.
        /// </summary>
        protected abstract XmlElement SaveLesson(T lesson, XmlDocument document, string coursePath);
    }

    /// <summary>
    /// The Lessons section: Lessons.section and the RTF files of the Lessons folder.
    /// </summary>
    public class BasicSection : LessonSection<BasicLesson>
    {
        public BasicSection()
        {
        }

        public BasicSection(string dirPath)
        {
            Load(dirPath);
        }

        protected override string Name => "Lessons";

        protected override BasicLesson LoadLesson(XmlNode lessonNode, string dirPath)
        {
            var lesson = new BasicLesson(lessonNode);
            lesson.Load(dirPath);
            return string.IsNullOrEmpty(lesson.LessonText) ? null : lesson;
        }

        protected override XmlElement SaveLesson(BasicLesson lesson, XmlDocument document, string coursePath)
        {
            lesson.Save(coursePath);
            return lesson.GetXml(document);
        }
    }

    /// <summary>
    /// A section of chapter lessons: a lesson is kept when its file holds a chapter.
    /// </summary>
    public abstract class ChaptersSection<T> : LessonSection<T> where T : PracticeLesson, new()
    {
        protected override T LoadLesson(XmlNode lessonNode, string dirPath)
        {
            var lesson = new T();
            lesson.SetXml(lessonNode);
            lesson.Load(dirPath);
            return lesson.Chapters.Count > 0 ? lesson : null;
        }

        protected override XmlElement SaveLesson(T lesson, XmlDocument document, string coursePath)
        {
            lesson.Save(coursePath);
            return lesson.GetXml(document);
        }
    }

    /// <summary>
    /// The Practices section: Practices.section and the chapter files of the Practices folder.
    /// </summary>
    public class PracticesSection : ChaptersSection<PracticeLesson>
    {
        public PracticesSection()
        {
        }

        public PracticesSection(string dirPath)
        {
            Load(dirPath);
        }

        protected override string Name => "Practices";
    }

    /// <summary>
    /// The Tests section: Tests.section and the passage files of the Tests folder.
    /// </summary>
    public class TestsSection : ChaptersSection<TestLesson>
    {
        public TestsSection()
        {
        }

        public TestsSection(string dirPath)
        {
            Load(dirPath);
        }

        protected override string Name => "Tests";
    }
}

/*
 * Loads and saves the numeric lessons: Numerics.section lists each lesson by name, and each
 * NumericLesson reads or writes its chapters in its own file. Save also deletes files in the
 * Numerics folder whose names match no lesson.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class NumericSection : BaseSection
    {
        private ObservableCollection<NumericLesson> _lessons = new();

        public NumericSection()
        {
        }

        /// <summary>
        /// Numerics.section must exist, or XmlDocument.Load throws. Lessons with no chapters after
        /// loading are left out, including those whose file is missing.
        /// </summary>
        public NumericSection(string dirPath)
        {
            string path = Path.Combine(dirPath, "Numerics.section");
            XmlDocument document = new();
            document.Load(path);
            var lessonsNode = document.SelectSingleNode("lessons");
            if (lessonsNode != null && lessonsNode.ChildNodes.Count > 0)
            {
                foreach (XmlNode lessonNode in lessonsNode.ChildNodes)
                {
                    var lesson = new NumericLesson(lessonNode);
                    lesson.Load(dirPath);
                    if (lesson.Chapters != null && lesson.Chapters.Count > 0)
                        Lessons.Add(lesson);
                }
            }
        }

        public ObservableCollection<NumericLesson> Lessons
        {
            get => _lessons;
            set
            {
                _lessons = value;
                OnPropertyChanged("Lessons");
            }
        }

        /// <summary>
        /// An exact, case-sensitive match on the trimmed lesson name, which Save uses to decide
        /// which files to keep.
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

        public void Save(string coursePath)
        {
            //Save Section
            string path = Path.Combine(coursePath, "Numerics.section");
            XmlDocument document = new();

            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", null);
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);

            var sessionsNode = document.CreateElement("lessons");
            document.AppendChild(sessionsNode);


            // Every lesson file is written before the cleanup, so current files are kept. A file
            // such as "Old.lesson" is deleted when no lesson is named "Old", and the section file
            // is written last.
            foreach (var practice in Lessons)
            {
                sessionsNode.AppendChild(practice.GetXml(document));
                practice.Save(coursePath);
            }

            var cPath = Path.Combine(coursePath, "Numerics");
            if (Directory.Exists(cPath))
            {
                var files = Directory.GetFiles(cPath);
                foreach (var file in files)
                {
                    var name = Path.GetFileNameWithoutExtension(file);
                    if (!IsLessonExists(name))
                        File.Delete(file);
                }
            }

            document.Save(path);
        }
    }
}

/*
 * Loads and saves the list of game lessons: Games.section names each lesson, and GameLesson reads
 * or writes each lesson's text in its own file. Save also deletes files in the Games folder that
 * no longer match a lesson, so the folder mirrors the collection.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class GamesSection : BaseSection
    {
        private ObservableCollection<GameLesson> _lessons = new();

        public GamesSection()
        {
        }

        /// <summary>
        /// Games.section must exist, since XmlDocument.Load throws otherwise. Lessons whose file is
        /// missing or holds only whitespace are dropped.
        /// </summary>
        public GamesSection(string direPath)
        {
            string path = Path.Combine(direPath, "Games.section");
            XmlDocument document = new();
            document.Load(path);
            var gamesNode = document.SelectSingleNode("games");
            if (gamesNode != null && gamesNode.ChildNodes.Count > 0)
            {
                foreach (XmlNode gameNode in gamesNode.ChildNodes)
                {
                    var lesson = new GameLesson(gameNode);
                    lesson.Load(direPath);
                    if (!string.IsNullOrWhiteSpace(lesson.LessonText))
                        Lessons.Add(lesson);
                }
            }
        }

        public ObservableCollection<GameLesson> Lessons
        {
            get => _lessons;
            set
            {
                _lessons = value;
                OnPropertyChanged("Lessons");
            }
        }

        public bool IsLessonExists(string lessonName)
        {
            foreach (var item in Lessons)
            {
                // Compares the trimmed lesson name with the argument exactly and case-sensitively.
                if (item.LessonName?.Trim() == lessonName)
                    return true;
            }
            return false;
        }

        public void Save(string coursePath)
        {
            //Save Section
            string path = Path.Combine(coursePath, "Games.section");
            XmlDocument document = new();

            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", null);
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);

            var gamesNode = document.CreateElement("games");
            document.AppendChild(gamesNode);


            // Lesson files are written before the cleanup below, so each current lesson's file
            // survives it. A file is deleted when its name without extension matches no lesson;
            // for example, "Old.lesson" goes when no lesson is named "Old".
            foreach (var game in Lessons)
            {
                gamesNode.AppendChild(game.GetXml(document));
                game.Save(coursePath);
            }

            var cPath = Path.Combine(coursePath, "Games");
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

/*
 * Loads and saves the kids lessons listed in Kids.section, along with the image files offered for
 * their chapters. Each KidLesson reads and writes its own chapter file. Save rewrites the index
 * and removes lesson files in the Kids folder that no longer match a lesson.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class KidsSection : BaseSection
    {
        private ObservableCollection<KidLesson> _lessons = new();
        private ObservableCollection<ImageResource> _imageResource = new();

        public KidsSection()
        {
        }

        /// <summary>
        /// Unlike the other sections, a missing Kids.section is allowed and leaves Lessons empty.
        /// Lessons with no chapters are dropped, and image resources load either way.
        /// </summary>
        public KidsSection(string dirPath)
        {
            string path = Path.Combine(dirPath, "Kids.section");
            if (File.Exists(path))
            {
                XmlDocument document = new();
                document.Load(path);
                var lessonsNode = document.SelectSingleNode("lessons");
                if (lessonsNode != null && lessonsNode.ChildNodes.Count > 0)
                {
                    foreach (XmlNode lessonNode in lessonsNode.ChildNodes)
                    {
                        var lesson = new KidLesson(lessonNode);
                        lesson.Load(dirPath);
                        if (lesson.Chapters != null && lesson.Chapters.Count > 0)
                            Lessons.Add(lesson);
                    }
                }
            }
            LoadResources(dirPath);
        }

        public ObservableCollection<KidLesson> Lessons
        {
            get => _lessons;
            set
            {
                _lessons = value;
                OnPropertyChanged("Lessons");
            }
        }

        public ObservableCollection<ImageResource> ImageResources
        {
            get => _imageResource;
            set
            {
                _imageResource = value;
                OnPropertyChanged("ImageResources");
            }
        }

        /// <summary>
        /// Lists .png, .jpg and .jpeg files from Kids/Images one pattern at a time, so images come
        /// grouped by extension rather than sorted overall. The list is cleared only when the
        /// folder exists; otherwise the current entries remain.
        /// </summary>
        public void LoadResources(string coursePath)
        {
            var dPath = Path.Combine(coursePath, "Kids", "Images");
            if (Directory.Exists(dPath))
            {
                string[] filters= new[] { "*.png", "*.jpg", "*.jpeg" };

                ImageResources.Clear();
                foreach (var filter in filters)
                {
                    var files = Directory.GetFiles(dPath, filter);
                    foreach (var file in files)
                    {
                        var res = new ImageResource(file, ImageResourceTypes.System);
                        ImageResources.Add(res);
                    }
                }
            }
        }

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
            string path = Path.Combine(coursePath, "Kids.section");
            XmlDocument document = new();

            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", null);
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);

            var lessonsNode = document.CreateElement("lessons");
            document.AppendChild(lessonsNode);


            // Lesson files are written before the cleanup, so current lessons keep theirs.
            // Directory.GetFiles lists only files directly inside Kids, so the Images subfolder
            // and its pictures are never deleted here. Any other top-level file whose name, minus
            // extension, matches no lesson is removed.
            foreach (var lesson in Lessons)
            {
                lessonsNode.AppendChild(lesson.GetXml(document));
                lesson.Save(coursePath);
            }

            var cPath = Path.Combine(coursePath, "Kids");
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

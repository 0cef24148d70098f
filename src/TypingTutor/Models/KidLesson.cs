/*
 * Holds a kids lesson as an ordered list of chapters, each with text and an optional image name. A
 * current position lets Prev, Next and GetChapter step through them. The section file stores only
 * the name attributes through GetXml and SetXml. Load and Save read and write the chapters in a
 * separate XML file named after the lesson in the course's Kids folder.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class KidLesson : BaseLesson
    {
        private int _index;
        private ObservableCollection<KidChapter> _chapters = new();

        public KidLesson()
        {
        }

        public KidLesson(XmlNode xmlNode)
        {
            SetXml(xmlNode);
        }

        public ObservableCollection<KidChapter> Chapters
        {
            get => _chapters;
            set
            {
                _chapters = value;
                OnPropertyChanged("Chapters");
            }
        }

        /// <summary>
        /// Out-of-range values are ignored, but the change notice is still raised; with three
        /// chapters, setting 5 keeps the old index. Replacing or shrinking Chapters does not reset
        /// the stored index.
        /// </summary>
        public int Index
        {
            get => _index;
            set
            {
                if (Chapters != null && value >= 0 && value < Chapters.Count)
                    _index = value;

                OnPropertyChanged("Index");
            }
        }

        /// <summary>
        /// Bounds are checked again because Chapters may have shrunk after Index was set, so this
        /// returns null instead of throwing.
        /// </summary>
        public KidChapter? GetChapter()
        {
            if (Chapters.Count < 1 || Index < 0 || Index >= Chapters.Count)
                return null;

            return Chapters[Index];
        }

        public void Prev()
        {
            if (Index > 0)
                Index--;
        }

        public void Next()
        {
            if (Index < (Chapters.Count - 1))
                Index++;
        }

        public XmlElement GetXml(XmlDocument xDoc)
        {
            XmlElement element = xDoc.CreateElement("lesson");
            XmlAttribute name = xDoc.CreateAttribute("name");
            name.Value = LessonName.Trim();
            element.Attributes.Append(name);

            XmlAttribute localName = xDoc.CreateAttribute("local_name");
            localName.Value = LocalName;
            element.Attributes.Append(localName);

            return element;
        }

        public void SetXml(XmlNode xmlNode)
        {
            // Requires a "name" attribute; local_name is optional.
            LessonName = xmlNode.Attributes["name"].Value.Trim();
            if (xmlNode.Attributes["local_name"] != null)
                LocalName = xmlNode.Attributes["local_name"].Value;
        }

        /// <summary>
        /// Chapters are cleared only when the file exists, so a missing file keeps the current
        /// list. The file must have a "chapters" root. Each child's "text" and "image" elements are
        /// read, either may be absent, and chapters with blank text are skipped. Index is not
        /// reset.
        /// </summary>
        public void Load(string coursePath)
        {
            var cPath = Path.Combine(coursePath, "Kids", LessonName + ".lesson");
            if (!File.Exists(cPath))
                return;

            Chapters.Clear();
            XmlDocument document = new();
            document.Load(cPath);

            var chapters = document.SelectSingleNode("chapters").ChildNodes;
            foreach (XmlNode node in chapters)
            {
                string? text = null;
                var textNode = node.SelectSingleNode("text");
                if (textNode != null)
                    text = textNode.InnerText;

                string? imageName = null;
                var imageNode = node.SelectSingleNode("image");
                if (imageNode != null)
                    imageName = imageNode.InnerText;

                var chapter = new KidChapter(text, imageName);
                if (!string.IsNullOrWhiteSpace(chapter.Text))
                    Chapters.Add(chapter);
            }
        }

        public void Save(string coursePath)
        {
            var cPath = Path.Combine(coursePath, "Kids");
            if (!Directory.Exists(cPath))
                Directory.CreateDirectory(cPath);

            var path = Path.Combine(cPath, LessonName.Trim() + ".lesson");
            XmlDocument document = new();
            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", null);
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);

            XmlElement chaptersNode = document.CreateElement("chapters");
            document.AppendChild(chaptersNode);

            // Every chapter gets both a text and an image element, even when ImageName is empty.
            foreach (var chapter in Chapters)
            {
                XmlElement chapterNode = document.CreateElement("chapter");
                chaptersNode.AppendChild(chapterNode);

                XmlElement textNode = document.CreateElement("text");
                textNode.InnerText = chapter.Text;
                chapterNode.AppendChild(textNode);

                XmlElement imageNode = document.CreateElement("image");
                imageNode.InnerText = chapter.ImageName;
                chapterNode.AppendChild(imageNode);
            }

            document.Save(path);
        }
    }
}

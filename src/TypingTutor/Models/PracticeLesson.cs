/*
 * Holds a practice lesson as an ordered list of chapter strings, with a current position for
 * stepping through them. Name attributes go to the section file through GetXml and SetXml. Load
 * and Save keep the chapters in an XML file named after the lesson inside the folder given by
 * Folder, so a subclass changes only that property to store its lessons elsewhere.
 */
using System.Collections.ObjectModel;
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class PracticeLesson : BaseLesson
    {
        private int _index;
        private ObservableCollection<string> _chapters = new();

        public PracticeLesson()
        {
        }

        public PracticeLesson(XmlNode xmlNode)
        {
            SetXml(xmlNode);
        }

        // The folder of the course that holds the lesson files; TestLesson keeps its own.
        protected virtual string Folder => "Practices";

        public ObservableCollection<string> Chapters
        {
            get => _chapters;
            set
            {
                _chapters = value;
                OnPropertyChanged("Chapters");
            }
        }

        /// <summary>
        /// Out-of-range values are dropped while the notice is still raised. With two chapters,
        /// Prev at index 0 and Next at index 1 both leave Index unchanged.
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

        public string GetChapter()
        {
            if (Chapters.Count < 1 || Index < 0 || Index >= Chapters.Count)
                return "";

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
            LessonName = xmlNode.Attributes["name"].Value.Trim();
            if (xmlNode.Attributes["local_name"] != null)
                LocalName = xmlNode.Attributes["local_name"].Value;
        }

        /// <summary>
        /// Trims the name as Save does, so both build the same path even if LessonName was set with
        /// surrounding spaces. A missing file keeps the current chapters, and each non-blank child
        /// of the required "chapters" root becomes one chapter.
        /// </summary>
        public void Load(string coursePath)
        {
            var cPath = Path.Combine(coursePath, Folder, LessonName.Trim() + ".lesson");
            if (!File.Exists(cPath))
                return;

            Chapters.Clear();
            XmlDocument document = new();
            document.Load(cPath);

            var chapters = document.SelectSingleNode("chapters").ChildNodes;
            foreach (XmlNode node in chapters)
            {
                if (!string.IsNullOrWhiteSpace(node.InnerText))
                    Chapters.Add(node.InnerText);
            }
        }

        /// <summary>
        /// Creates the folder if needed and overwrites the lesson file. An empty Chapters list
        /// gives a file with an empty root, which Load reads back as no chapters.
        /// </summary>
        public void Save(string coursePath)
        {
            var cPath = Path.Combine(coursePath, Folder);
            if (!Directory.Exists(cPath))
                Directory.CreateDirectory(cPath);

            var path = Path.Combine(cPath, LessonName.Trim() + ".lesson");
            XmlDocument document = new();
            XmlDeclaration xmldecl = document.CreateXmlDeclaration("1.0", "UTF-8", null);
            XmlElement root = document.DocumentElement;
            document.InsertBefore(xmldecl, root);

            XmlElement chaptersNode = document.CreateElement("chapters");
            document.AppendChild(chaptersNode);

            foreach (string chapter in Chapters)
            {
                XmlElement chapterNode = document.CreateElement("chapter");
                chapterNode.InnerText = chapter;
                chaptersNode.AppendChild(chapterNode);
            }

            document.Save(path);
        }
    }
}

/*
 * Moves one lesson between two stores: SetXml and GetXml read and write its entry in the section
 * file (name, local_name and the practice text), while Load and Save read and write its text file.
 * SetXml, or the constructor that calls it, must run before Load or Save, because both build the
 * file path from LessonName.
 */
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    /// <summary>
    /// A lesson of the Lessons section: its RTF text is the file "Lessons/&lt;LessonName&gt;.lesson"
    /// (it may hold &lt;IMG_LINK:image&gt; markers), and the practice text typed after it is kept in
    /// the lesson's entry of Lessons.section.
    /// </summary>
    public class BasicLesson : BaseLesson
    {
        private string _lessonText = "";
        private string _practiceText = "";

        public BasicLesson()
        {
        }

        public BasicLesson(XmlNode xmlNode)
        {
            // A node without a name attribute throws here, since SetXml reads that attribute
            // unguarded.
            SetXml(xmlNode);
        }

        public string LessonText
        {
            get => _lessonText;
            set
            {
                _lessonText = value;
                OnPropertyChanged("LessonText");
            }
        }

        /// <summary>
        /// Empty when the lesson has nothing to type.
        /// </summary>
        public string PracticeText
        {
            get => _practiceText;
            set
            {
                _practiceText = value;
                OnPropertyChanged("PracticeText");
            }
        }

        public XmlElement GetXml(XmlDocument xDoc)
        {
            XmlElement element = xDoc.CreateElement("lesson");
            // Trimmed like the file name Save writes, so IsLessonExists can match the entry to its
            // file.
            element.SetAttribute("name", LessonName.Trim());
            element.SetAttribute("local_name", LocalName);
            XmlElement practice = xDoc.CreateElement("practice");
            practice.InnerText = PracticeText ?? "";
            element.AppendChild(practice);
            return element;
        }

        public void SetXml(XmlNode xmlNode)
        {
            LessonName = xmlNode.Attributes["name"].Value.Trim();
            // local_name is optional; without it LocalName keeps its prior value, which is empty
            // on a new lesson.
            if (xmlNode.Attributes["local_name"] != null)
                LocalName = xmlNode.Attributes["local_name"].Value;
            var practice = xmlNode.SelectSingleNode("practice");
            // A missing practice element leaves PracticeText unchanged.
            if (practice != null)
                PracticeText = practice.InnerText;
        }

        public void Load(string coursePath)
        {
            var path = Path.Combine(coursePath, "Lessons", LessonName.Trim() + ".lesson");
            // A missing file leaves LessonText empty on a new lesson, and BasicSection then drops
            // the lesson.
            if (File.Exists(path))
                LessonText = File.ReadAllText(path);
        }

        public void Save(string coursePath)
        {
            var path = Path.Combine(coursePath, "Lessons");
            if (!Directory.Exists(path))
                Directory.CreateDirectory(path);
            // This overwrites any existing file; a null text is written as an empty file.
            File.WriteAllText(Path.Combine(path, LessonName.Trim() + ".lesson"), LessonText ?? "");
        }
    }
}

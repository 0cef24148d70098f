/*
 * Represents a game lesson whose name and local name are stored as attributes of a "lesson"
 * element in the section file. Its whole text lives in a separate file named after the lesson in
 * the course's Games folder. SetXml and GetXml handle the attributes, and Load and Save handle the
 * text file.
 */
using System.IO;
using System.Xml;

namespace TypingTutor.Models
{
    public class GameLesson : BaseLesson
    {
        private string? _lessonText;

        public GameLesson()
        {

        }

        public GameLesson(XmlNode xmlNode)
        {
            SetXml(xmlNode);
        }

        public string? LessonText
        {
            get => _lessonText;
            set
            {
                _lessonText = value;
                OnPropertyChanged("LessonText");
            }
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
            // Requires a "name" attribute, trimmed so that the path Load builds matches the one
            // Save builds. local_name is optional and stays unchanged when absent.
            LessonName = xmlNode.Attributes["name"].Value.Trim();
            if (xmlNode.Attributes["local_name"] != null)
                LocalName = xmlNode.Attributes["local_name"].Value;
        }

        public void Load(string coursePath)
        {
            // A missing file leaves LessonText as it was.
            var cPath = Path.Combine(coursePath, "Games", LessonName + ".lesson");
            if (!File.Exists(cPath))
                return;
            using StreamReader reader = new(cPath);
            LessonText = reader.ReadToEnd();
        }

        public void Save(string coursePath)
        {
            var cPath = Path.Combine(coursePath, "Games");
            if (!Directory.Exists(cPath))
                Directory.CreateDirectory(cPath);

            using (StreamWriter writer = new(Path.Combine(cPath, LessonName.Trim() + ".lesson")))
            {
                writer.Write(LessonText);
            }
        }
    }
}

using TypingTutor.Models;

namespace TypingTutor.Utils
{
    /// <summary>
    /// One entry of the course list: Name is the course folder's name, Location the folder.
    /// </summary>
    public class CourseItem
    {
        public CourseItem(string name, string localName, string language, string location, CourseTypes type)
        {
            Name = name;
            LocalName = localName;
            Language = language;
            Location = location;
            Type = type;
        }

        public string Name { get; set; }
        public string LocalName { get; set; }
        public string Language { get; set; }
        public string Location { get; set; }
        public CourseTypes Type { get; set; }

        public override string ToString()
        {
            return LocalName;
        }
    }
}

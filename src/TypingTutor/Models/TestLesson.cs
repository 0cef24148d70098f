using System.Xml;

namespace TypingTutor.Models
{
    /// <summary>
    /// A test: passages kept as chapters, like a practice lesson, stored in
    /// "Tests/&lt;LessonName&gt;.lesson".
    /// </summary>
    public class TestLesson : PracticeLesson
    {
        public TestLesson()
        {
        }

        public TestLesson(XmlNode xmlNode) : base(xmlNode)
        {
        }

        protected override string Folder => "Tests";
    }
}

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

        protected override string Folder => "Tests";
    }
}

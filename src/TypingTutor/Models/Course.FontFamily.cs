using System.Windows.Media;

namespace TypingTutor.Models
{
    /// <summary>
    /// The WPF part of Course, kept apart so that the rest of Course builds without WPF.
    /// </summary>
    public partial class Course
    {
        /// <summary>
        /// The family named by CourseFont; null when the course names none.
        /// </summary>
        public FontFamily CourseFontFamily => string.IsNullOrWhiteSpace(CourseFont) ? null : new FontFamily(CourseFont);
    }
}

namespace TypingTutor.Utils
{
    /// <summary>
    /// A language: Name is its English name (the key of Settings.Language, Course.CourseLanguage
    /// and a keyboard's language), Culture its culture or language tag, LangCode its two-letter
    /// ISO code. PathData is the icon the course designer shows beside it.
    /// </summary>
    public class LanguageItem
    {
        public LanguageItem(string name, string nativeName, string culture)
        {
            Name = name;
            NativeName = nativeName;
            Culture = culture;
            LangCode = LanguageUtils.Get2ISOLangiageCode(culture);
        }

        public string Name { get; set; }
        public string NativeName { get; set; }
        public string Culture { get; set; }
        public string LangCode { get; set; }
        public string PathData { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}

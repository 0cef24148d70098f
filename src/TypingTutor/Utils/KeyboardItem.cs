namespace TypingTutor.Utils
{
    /// <summary>
    /// One entry of the keyboard list: Location is the full path of its .keyboard file.
    /// </summary>
    public class KeyboardItem
    {
        public KeyboardItem(string name, string localName, string language, string location)
        {
            Name = name;
            LocalName = localName;
            Language = language;
            Location = location;
        }

        public string Name { get; set; }
        public string LocalName { get; set; }
        public string Language { get; set; }
        public string Location { get; set; }

        public override string ToString()
        {
            return LocalName;
        }
    }
}

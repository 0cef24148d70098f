namespace TypingTutor.Views
{
    /// <summary>
    /// What FileDialogView asks for: a file to open, a file name to save to, or a folder.
    /// </summary>
    public enum FileDialogTypes
    {
        Open,
        Save,
        Folder
    }

    /// <summary>
    /// The button of the find dialog that raised the request.
    /// </summary>
    public enum FindReplaceTypes
    {
        Find,
        Replace,
        ReplaceAll
    }

    /// <summary>
    /// How a FileItem shows its icon: an image or path data.
    /// </summary>
    public enum IconTypes
    {
        Image,
        Path
    }

    /// <summary>
    /// The kind of entry a FileItem stands for in FileDialogView.
    /// </summary>
    public enum ItemTypes
    {
        Drive,
        Directory,
        File
    }

    /// <summary>
    /// Tab indices of OptionsView (General 0, Lessons 1, Practice 2, Tests 3, Games 4, Kids 5,
    /// Numeric 6, ...), under the names the views that open it use.
    /// </summary>
    public static class OptionsViewTabs
    {
        public const int Games = 4;
    }

    public static class OptionsTabs
    {
        public const int Kids = 5;
    }

    public static class PracticeSections
    {
        public const int Numeric = 6;
    }
}

namespace TypingTutor.Utils
{
    /// <summary>
    /// The kind of MessageView to show: its image, title and buttons.
    /// </summary>
    public enum MessageTypes
    {
        Message,
        Alert,
        Critical,
        Error,
        Options,
        Question
    }

    /// <summary>
    /// The button a MessageView was closed with; None when it was closed without one.
    /// </summary>
    public enum MessageResults
    {
        None,
        Yes,
        No,
        Cancel
    }
}

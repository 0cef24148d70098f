namespace TypingTutor.Controls
{
    /// <summary>
    /// The finger that types a key. Keyboard files, sample keys and the progress view use the
    /// member names.
    /// </summary>
    public enum Fingers
    {
        None,
        LeftPinky,
        LeftRing,
        LeftMiddle,
        LeftIndex,
        LeftThumb,
        RightThumb,
        RightIndex,
        RightMiddle,
        RightRing,
        RightPinky
    }
}

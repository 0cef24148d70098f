namespace TypingTutor.Controls
{
    /// <summary>
    /// Typewriter ribbon the paper control prints with.
    /// </summary>
    public enum RibbonTypes
    {
        Black,
        Red,
        Stencil
    }
}

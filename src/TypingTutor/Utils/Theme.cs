namespace TypingTutor.Utils
{
    /// <summary>
    /// The seven themes, in the order AppUtils.PopulateThemes lists them.
    /// </summary>
    public enum Theme
    {
        Original,
        Classic,
        Eco,
        Rebel,
        Khadi,
        Retro,
        Fluid
    }
}

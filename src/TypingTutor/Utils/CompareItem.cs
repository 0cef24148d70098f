namespace TypingTutor.Utils
{
    /// <summary>
    /// The constructor of CompareItem (CompareUtils.cs) that the diff uses for every item.
    /// </summary>
    public partial class CompareItem
    {
        public CompareItem(string source, string target, bool isMatch)
        {
            Source = source;
            Target = target;
            IsMatch = isMatch;
        }
    }
}

using System;

namespace TypingTutor.Utils
{
    /// <summary>
    /// SpellcheckView raises Find for the word it found, and LessonEditorView selects that word
    /// on Select: one value, both names.
    /// </summary>
    public enum SpeccheckTypes
    {
        Find,
        Select = Find,
        Replace
    }

    /// <summary>
    /// Raised by SpellcheckView for the text range [Start, Start + Length) of the edited text: to
    /// find (select) it, or to replace it with ReplaceWord.
    /// </summary>
    public class SpellcheckEventArg : EventArgs
    {
        public SpellcheckEventArg(SpeccheckTypes speccheckType, int start, int length, string replaceWord)
        {
            SpeccheckType = speccheckType;
            Start = start;
            Length = length;
            ReplaceWord = replaceWord;
        }

        public SpeccheckTypes SpeccheckType { get; }
        public int Start { get; }
        public int Length { get; }
        public string ReplaceWord { get; }
    }
}

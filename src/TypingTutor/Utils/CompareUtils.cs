/*
 * Compares an original text with a typed one at three nested levels: lines, then words inside
 * mismatched lines, then characters inside mismatched words. Each level builds a
 * longest-common-subsequence table with GetLongestMatrix and backtracks it with GetDifFromMatrix,
 * which yields, in order, items that match and items that exist only in the source or only in the
 * typed text. CompareLines and CompareWords pair up the one-sided items within each run of
 * mismatches so that a source entry takes over the neighbouring typed text, and then descend one
 * level into it. CompareItem holds the resulting tree, derives error and typo counts from it and
 * renders it as WPF inlines using the brushes CompareUtils copies into each item it creates. The
 * static Raw methods count differences by position alone, without this alignment.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;

namespace TypingTutor.Utils;

/// <summary>
/// The three brushes are read from resources once, when the instance is built, so a later theme
/// change reaches only new instances or items created after the properties are reassigned.
/// </summary>
public class CompareUtils
{
    public CompareUtils()
    {
        DefaultBrush = AppUtils.GetBrush("TextForegroundBrush", Brushes.Black);
        BackgroundBrush = AppUtils.GetBrush("TypeSelectionBrush", Brushes.Yellow);
        ErrorBrush = AppUtils.GetBrush("TypeErrorBrush", Brushes.Red);
    }

    public Brush DefaultBrush { get; set; }
    public Brush BackgroundBrush { get; set; }
    public Brush ErrorBrush { get; set; }

    /// <summary>
    /// Both texts are trimmed, CRLF and LF become CR, tabs become spaces, runs of spaces are
    /// collapsed to one, and the text is split on CR with empty lines dropped, so blank lines never
    /// count; "a\n\nb" becomes the two lines "a" and "b".
    /// </summary>
    public List<CompareItem> CompareText(string source, string target)
    {
        source = source.Trim().Replace("\r\n", "\r").Replace("\n", "\r").Replace("\t", " ");
        target = target.Trim().Replace("\r\n", "\r").Replace("\n", "\r").Replace("\t", " ");
        while (source.IndexOf("  ") >= 0) source = source.Replace("  ", " ");
        while (target.IndexOf("  ") >= 0) target = target.Replace("  ", " ");
        List<string> sourceLines = source.Split("\r".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
        List<string> targetLines = target.Split("\r".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
        List<CompareItem> compareItemLines = new();
        // The line-level diff fills compareItemLines through recursion one level deep per emitted
        // item, so the stack depth grows with the combined line count.
        GetDifFromMatrix(GetLongestMatrix(sourceLines, targetLines), sourceLines, targetLines, sourceLines.Count, targetLines.Count, compareItemLines);
        compareItemLines = CompareLines(compareItemLines);
        return compareItemLines;
    }

    public static int GetRawLength(string text)
    {
        return text.Length;
    }
    /// <summary>
    /// Counts runs of whitespace in the trimmed text and adds one; "a  b c" has two runs and gives
    /// 3, while an empty string has no runs and gives 1.
    /// </summary>
    public static int GetRawWordCount(string text)
    {
        var matches = Regex.Matches(text.Trim(), @"\s+", RegexOptions.IgnoreCase | RegexOptions.Singleline);
        if (matches is not null)
            return matches.Count + 1;
        return 1;
    }
    /// <summary>
    /// Compares words at the same line and word position with no realignment; each source word that
    /// differs or has no counterpart is one error, and extra typed words or lines are not counted.
    /// For source "the cat sat" and typed "the cat" the result is 1. Either input being null or
    /// empty gives 0.
    /// </summary>
    public static int GetRawErrorCount(string source, string typed)
    {
        if (string.IsNullOrEmpty(source) || string.IsNullOrEmpty(typed)) return 0;
        var srcStr = source.Replace("\r\n", "\n").Replace("\\r", "\n").Trim();
        var trgStr = typed.Replace("\r\n", "\n").Replace("\\r", "\n").Trim();
        while (srcStr.IndexOf("  ") >= 0) srcStr = srcStr.Replace("  ", " ");
        while (trgStr.IndexOf("  ") >= 0) trgStr = trgStr.Replace("  ", " ");
        List<string> srcLines = srcStr.Split("\n".ToCharArray()).ToList();
        List<string> trgLines = trgStr.Split("\n".ToCharArray()).ToList();
        int errors = 0;
        for(int i = 0; i < srcLines.Count; i++)
        {
            List<string> srcWords = srcLines[i].Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
            if (i < trgLines.Count)
            {
                List<string> trgWords = trgLines[i].Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
                for (int j = 0; j < srcWords.Count; j++)
                {
                    if (j < trgWords.Count)
                    {
                        if (srcWords[j] != trgWords[j])
                            errors++;
                    }
                    else
                        errors++;
                }
            }
            else
                errors += srcWords.Count;
        }
        return errors;
    }
    /// <summary>
    /// Line breaks become spaces, then characters are compared position by position; each source
    /// character past the end of the typed text adds one, and extra typed characters add nothing.
    /// For source "abcd" and typed "abx" there is one missing character and one mismatch, giving 2.
    /// A single inserted character shifts every later position, so each of those may count as well.
    /// </summary>
    public static int GetRawTypoCount(string source, string typed)
    {
        if (string.IsNullOrEmpty(source) || string.IsNullOrEmpty(typed)) return 0;
        var srcStr = source.Replace("\r\n", " ").Replace("\n", " ").Replace("\r", " ").Trim();
        var trgStr = typed.Replace("\r\n", " ").Replace("\n", " ").Replace("\r", " ").Trim();
        int typos = 0;
        var minlen = Math.Min(srcStr.Length, trgStr.Length);
        var maxlen = Math.Max(srcStr.Length, trgStr.Length);
        if(srcStr.Length > trgStr.Length)
        {
            typos += (maxlen - minlen);
        }
        for (int i = 0; i < minlen; i++)
            if (srcStr[i] != trgStr[i]) typos++;
        return typos;
    }

    /// <summary>
    /// Builds the LCS length table, where result[i, k] is the length of the longest common
    /// subsequence of the first i source items and the first k target items; row 0 and column 0
    /// stay zero. Items are compared with case-sensitive string Equals. For ["a","b"] against
    /// ["b"], result[2,1] is 1.
    /// </summary>
    int[,] GetLongestMatrix(List<string> srcWords, List<string> trgWords)
    {
        int[,] result = new int[srcWords.Count + 1, trgWords.Count + 1];

        for (int i = 0; i < srcWords.Count; i++)
            result[i, 0] = 0;

        for (int i = 0; i < trgWords.Count; i++)
            result[0, i] = 0;

        for (int i = 1; i <= srcWords.Count; i++)
        {
            for (int k = 1; k <= trgWords.Count; k++)
            {
                if (srcWords[i - 1].Equals(trgWords[k - 1]))
                    result[i, k] = result[i - 1, k - 1] + 1;
                else
                    result[i, k] = Math.Max(result[i, k - 1], result[i - 1, k]);
            }
        }

        return result;
    }
    /// <summary>
    /// Backtracks from cell (srcCount, trgCount), recursing before each Add so that items come out
    /// in forward order. Equal last items become a match; otherwise a target-only item is taken
    /// when the left cell is at least the upper cell, and a source-only item is taken otherwise.
    /// For source ["x"] and target ["y"] the output is a source-only x followed by a target-only y.
    /// When both counts reach zero, nothing is added.
    /// </summary>
    void GetDifFromMatrix(int[,] matrix, List<string> srcWords, List<string> trgWords, int srcCount, int trgCount, List<CompareItem> resultItems)
    {
        if (srcCount > 0 && trgCount > 0 && (srcWords[srcCount - 1] == trgWords[trgCount - 1]))
        {
            GetDifFromMatrix(matrix, srcWords, trgWords, srcCount - 1, trgCount - 1, resultItems);
            resultItems.Add(new CompareItem(srcWords[srcCount - 1], trgWords[trgCount - 1], true) { DefaultBrush = DefaultBrush, BackgroundBrush = BackgroundBrush, ErrorBrush = ErrorBrush });
        }
        else
        {
            if (trgCount > 0 && (srcCount == 0 || matrix[srcCount, trgCount - 1] >= matrix[srcCount - 1, trgCount]))
            {
                GetDifFromMatrix(matrix, srcWords, trgWords, srcCount, trgCount - 1, resultItems);
                resultItems.Add(new CompareItem(string.Empty, trgWords[trgCount - 1], false) { DefaultBrush = DefaultBrush, BackgroundBrush = BackgroundBrush, ErrorBrush = ErrorBrush });
            }
            else if (srcCount > 0 && (trgCount == 0 || matrix[srcCount, trgCount - 1] < matrix[srcCount - 1, trgCount]))
            {
                GetDifFromMatrix(matrix, srcWords, trgWords, srcCount - 1, trgCount, resultItems);
                resultItems.Add(new CompareItem(srcWords[srcCount - 1], string.Empty, false) { DefaultBrush = DefaultBrush, BackgroundBrush = BackgroundBrush, ErrorBrush = ErrorBrush });
            }
        }
    }

    /// <summary>
    /// Marks visited items as lines, then collects each maximal run of mismatched items into
    /// source-only and target-only indexes. The k-th source-only line receives the k-th target-only
    /// line's text, the donor is emptied, and the pair is compared word by word; leftovers with no
    /// partner stay one-sided. The loop starts a run only before the last index, so the final item
    /// is reached only as part of a run that begins earlier.
    /// </summary>
    List<CompareItem> CompareLines(List<CompareItem> resultLines)
    {
        for (int i = 0; i < resultLines.Count - 1; i++)
        {
            var curItem = resultLines[i];
            curItem.CompareItemType = CompareItem.CompareItemTypes.Line;
            if (curItem.IsMatch == false)
            {
                List<int> srcUnique = new();
                List<int> trgUnique = new();

                int j = i;
                while (!curItem.IsMatch)
                {
                    if (!string.IsNullOrEmpty(curItem.Source))
                        srcUnique.Add(j);
                    else
                        trgUnique.Add(j);
                    if ((j + 1) < resultLines.Count && resultLines[j + 1].IsMatch == false)
                    {
                        curItem = resultLines[j + 1];
                        j++;
                    }
                    else
                        break;
                }
                int len = Math.Min(srcUnique.Count, trgUnique.Count);
                for (int k = 0; k < len; k++)
                {
                    var target = resultLines[trgUnique[k]].Target;
                    resultLines[srcUnique[k]].Target = target;
                    resultLines[trgUnique[k]].Target = string.Empty;
                    CompareLine(resultLines[srcUnique[k]]);
                }
                // Jumps to the end of the run; the loop's increment then moves to the item after
                // it.
                i = j;
            }
        }
        // Drops the donor items emptied above, which now have neither source nor target text.
        resultLines = resultLines.Where(x => !string.IsNullOrEmpty(x.Source) || !string.IsNullOrEmpty(x.Target)).ToList();
        return resultLines;
    }
    /// <summary>
    /// Splits the paired line into words and appends a space to every word except the last, so that
    /// rendering the word items one after another reproduces the spacing. A consequence is that
    /// word position matters: for "a b" against "b a" the items are "a ","b" and "b ","a", and none
    /// of them match.
    /// </summary>
    void CompareLine(CompareItem resultLine)
    {
        var srcWordStr = resultLine.Source.Trim().Replace("\t", " ");
        var trgWordStr = resultLine.Target.Trim().Replace("\t", " ");
        while (srcWordStr.IndexOf("  ") >= 0) srcWordStr = srcWordStr.Replace("  ", " ");
        while (trgWordStr.IndexOf("  ") >= 0) trgWordStr = trgWordStr.Replace("  ", " ");
        List<string> sourceWords = srcWordStr.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
        List<string> targetWords = trgWordStr.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList();
        for (int i = 0; i < sourceWords.Count - 1; i++)
            sourceWords[i] = sourceWords[i] + " ";
        for (int i = 0; i < targetWords.Count - 1; i++)
            targetWords[i] = targetWords[i] + " ";

        List<CompareItem> wordsResultList = new();
        GetDifFromMatrix(GetLongestMatrix(sourceWords, targetWords), sourceWords, targetWords, sourceWords.Count, targetWords.Count, wordsResultList);
        foreach (var word in wordsResultList)
            word.CompareItemType = CompareItem.CompareItemTypes.Word;
        resultLine.WordItems = wordsResultList;
        CompareWords(resultLine);
    }
    /// <summary>
    /// Uses the same run-pairing scheme as CompareLines, but on word items, comparing each pair
    /// character by character. Items are typed as Line while the loop runs, and afterwards every
    /// item that survives is reset to Word, because ErrorCount and the format properties branch on
    /// that type.
    /// </summary>
    void CompareWords(CompareItem resultLine)
    {
        var srcWordItems = resultLine.WordItems;
        for (int i = 0; i < srcWordItems.Count - 1; i++)
        {
            var curItem = srcWordItems[i];
            curItem.CompareItemType = CompareItem.CompareItemTypes.Line;
            if (curItem.IsMatch == false)
            {
                List<int> srcUnique = new();
                List<int> trgUnique = new();

                int j = i;
                while (!curItem.IsMatch)
                {
                    if (!string.IsNullOrEmpty(curItem.Source))
                        srcUnique.Add(j);
                    else
                        trgUnique.Add(j);
                    if ((j + 1) < srcWordItems.Count && srcWordItems[j + 1].IsMatch == false)
                    {
                        curItem = srcWordItems[j + 1];
                        j++;
                    }
                    else
                        break;
                }
                int len = Math.Min(srcUnique.Count, trgUnique.Count);
                for (int k = 0; k < len; k++)
                {
                    var target = srcWordItems[trgUnique[k]].Target;
                    srcWordItems[srcUnique[k]].Target = target;
                    srcWordItems[trgUnique[k]].Target = string.Empty;
                    CompareWord(srcWordItems[srcUnique[k]]);
                }
                i = j;
            }
        }
        srcWordItems = srcWordItems.Where(x => !string.IsNullOrEmpty(x.Source) || !string.IsNullOrEmpty(x.Target)).ToList();
        foreach (var word in srcWordItems)
            word.CompareItemType = CompareItem.CompareItemTypes.Word;
        resultLine.WordItems = srcWordItems;
    }
    /// <summary>
    /// Treats each character as a one-character string and reuses the same LCS diff; "cat " against
    /// "cut " gives c matched, a source-only, u target-only, then t and the space matched.
    /// </summary>
    void CompareWord(CompareItem wordItem)
    {
        string srcText = wordItem.Source;
        string trgText = wordItem.Target;
        var sourceChars = srcText.Select(c => c.ToString()).ToList();
        var targetChars = trgText.Select(c => c.ToString()).ToList();
        List<CompareItem> charResultList = new();
        GetDifFromMatrix(GetLongestMatrix(sourceChars, targetChars), sourceChars, targetChars, sourceChars.Count, targetChars.Count, charResultList);
        foreach (var c in charResultList)
            c.CompareItemType = CompareItem.CompareItemTypes.Char;
        wordItem.WordItems = charResultList;
    }
}

public partial class CompareItem
{
    /// <summary>
    /// Records the level of the diff that produced an item; the counting and rendering logic
    /// branches on it.
    /// </summary>
    public enum CompareItemTypes { Line, Word, Char }
    public CompareItemTypes CompareItemType { get; set; }

    public string Source { get; set; }
    public string Target { get; set; }
    public bool IsMatch { get; set; }
    public int WordCount
    {
        get
        {
            return Source.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Length;
        }
    }
    public int Length
    {
        get
        {
            return Source.Length;
        }
    }
    public int TargetdWordCount
    {
        get
        {
            return Target.Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Length;
        }
    }
    public int TargetLength
    {
        get
        {
            return Target.Length;
        }
    }
    /// <summary>
    /// A match counts 0. A line that has word items counts its mismatched words that carry source
    /// text, so missing or misspelled words count but extra typed words do not. Any other item
    /// counts every source word, so an unpaired source-only line "one two" counts 2 and a
    /// target-only item counts 0.
    /// </summary>
    public int ErrorCount
    {
        get
        {
            if (IsMatch)
                return 0;
            if (WordItems is not null && CompareItemType == CompareItemTypes.Line)
            {
                int errors = 0;
                foreach(var item in WordItems)
                    if(!item.IsMatch && !string.IsNullOrEmpty(item.Source))
                        errors++;
                return errors;
            }
            return Source.Trim().Split(" ".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).Length;

        }
    }
    /// <summary>
    /// Sums Typos recursively over mismatched children that carry source text; an item with no
    /// children counts its non-space source characters, so a missing letter counts 1 and a missing
    /// space counts 0.
    /// </summary>
    public int Typos
    {
        get
        {
            if (IsMatch)
                return 0;
            if (WordItems is not null)
            {
                int errors = 0;
                foreach (var item in WordItems)
                    if (!item.IsMatch && !string.IsNullOrEmpty(item.Source))
                        errors += item.Typos;
                return errors;
            }
            return Source.Trim().Replace(" ", "").Length;
        }
    }

    public List<CompareItem> WordItems { get; set; }
    public bool IsWord { get; set; }

    public string SourceString
    {
        get
        {
            return null;
        }
    }
    public string TargetString
    {
        get
        {
            return null;
        }
    }

    public Brush DefaultBrush { get; set; }
    public Brush BackgroundBrush { get; set; }
    public Brush ErrorBrush { get; set; }

    /// <summary>
    /// Matched items render in DefaultBrush. Items with children concatenate their children's
    /// source inlines, skipping target-only children, and wrap each mismatched word in a Span
    /// highlighted with BackgroundBrush. A leaf whose source and target differ renders in
    /// ErrorBrush.
    /// </summary>
    public List<Inline> SourceFormat
    {
        get
        {
            var inlines = new List<Inline>();

            if (IsMatch)
                inlines.Add(new Run(Source) { Foreground = DefaultBrush });
            else if (WordItems is not null)
            {
                foreach (var item in WordItems)
                {
                    if (!string.IsNullOrEmpty(item.Source))
                    {
                        if (item.CompareItemType == CompareItemTypes.Word && !item.IsMatch)
                        {
                            var span = new Span();
                            span.Inlines.AddRange(item.SourceFormat);
                            span.Background = BackgroundBrush;
                            inlines.Add(span);
                        }
                        else
                            inlines.AddRange(item.SourceFormat);
                    }
                }
            }
            else if (Source == Target)
                inlines.Add(new Run(Source) { Foreground = DefaultBrush });
            else
                inlines.Add(new Run(Source) { Foreground = ErrorBrush });
            return inlines;
        }
    }
    /// <summary>
    /// Mirrors SourceFormat for the typed text, skipping source-only children; a leaf whose source
    /// and target differ uses Brushes.Red directly rather than ErrorBrush.
    /// </summary>
    public List<Inline> TargetFormat
    {
        get
        {
            var inlines = new List<Inline>();

            if (IsMatch)
                inlines.Add(new Run(Target) { Foreground = DefaultBrush });
            else if (WordItems is not null)
            {
                foreach (var item in WordItems)
                {
                    if (!string.IsNullOrEmpty(item.Target))
                    {
                        if (item.CompareItemType == CompareItemTypes.Word && !item.IsMatch)
                        {
                            var span = new Span();
                            span.Inlines.AddRange(item.TargetFormat);
                            span.Background = BackgroundBrush;
                            inlines.Add(span);
                        }
                        else
                            inlines.AddRange(item.TargetFormat);
                    }
                }
            }
            else if (Source == Target)
                inlines.Add(new Run(Target) { Foreground = DefaultBrush });
            else
                inlines.Add(new Run(Target) { Foreground = Brushes.Red });
            return inlines;
        }
    }
}

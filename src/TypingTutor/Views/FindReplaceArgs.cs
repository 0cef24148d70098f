/*
 * Carries one find or replace request: the search and replacement text, the operation kind, and
 * the direction, regular expression, whole word and match case options.
 */
namespace TypingTutor.Views
  {
  public class FindReplaceArgs
    {
    public string FindString
      {
      get;
      set;
      }

    public string ReplaceString
      {
      get;
      set;
      }

    public FindReplaceTypes FindReplaceType
      {
      get;
      set;
      }

    public bool Down
      {
      get;
      set;
      }

    public bool RegularExp
      {
      get;
      set;
      }

    public bool WholeWord
      {
      get;
      set;
      }

    public bool MatchCase
      {
      get;
      set;
      }
    }
  }

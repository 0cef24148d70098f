/*
 * Bundles file-dialog settings with name fields that start empty. The constructor sets the dialog
 * type, filter, multi-select flag and start folder, and every setting except the type has a
 * default.
 */
#nullable disable
using System.Collections.Generic;

namespace TypingTutor.Views
  {
  public class FileDialogItem
    {
    /// <summary>
    /// The parameterless form leaves FileDialogType at the enum's default value and Delimiter as
    /// null.
    /// </summary>
    public FileDialogItem() { }

    public FileDialogItem (FileDialogTypes fileDialogType, string filter = "ALL|*.*", bool multiSelect = false,
      string initialDirectory = "")
      {
      this.FileDialogType = fileDialogType;
      this.Filter = filter;
      this.MultiSelect = multiSelect;
      this.InitialDirectory = initialDirectory;
      }//end constructor

    public string FileName { get; set; } = string.Empty;

    public List<string> FileNames { get; set; } = new();

    /// <summary>
    /// Filter is a pipe-separated label and pattern pair, and it has the same default as the
    /// constructor's parameter.
    /// </summary>
    public string Filter { get; set; } = "ALL|*.*";

    public string InitialDirectory { get; set; } = string.Empty;

    public string SaveName { get; set; } = string.Empty;

    public FileDialogTypes FileDialogType { get; set; }

    public bool LastFilter { get; set; }

    public bool MultiSelect { get; set; }

    public bool IsDelimiter { get; set; }

    public string Delimiter { get; set; }
    } // end class
  }

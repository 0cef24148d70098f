/*
 * Represents a file or folder entry for display, holding its name, paths, child items and one
 * icon. Setting ImageSource or PathData also switches IconType, and both Visibility properties
 * derive from IconType, so at most one icon form is visible. The two constructors differ only in
 * which icon they take. Each skips a null or empty icon, so IconType then keeps its default.
 */
#nullable disable
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media;

namespace TypingTutor.Views
  {
  public class FileItem
    {
    private ImageSource _imageSource;
    private string _pathData = string.Empty;

    public List<FileItem> Items { get; set; } = new();

    public FileItem (string name, string path, ItemTypes itemType, ImageSource imageSource, string parentPath)
      {
      this.Name = name;
      this.Path = path;
      this.ItemType = itemType;
      this.ParentPath = parentPath;

      if (imageSource != null)
        this.ImageSource = imageSource;

      // Directory names lose surrounding spaces and trailing backslashes, so "C:\ " becomes "C:".
      if (itemType == ItemTypes.Directory)
        this.Name = this.Name.Trim().TrimEnd('\\');
      }

    public FileItem (string name, string path, ItemTypes itemType, string pathData, string parentPath)
      {
      this.Name = name;
      this.Path = path;
      this.ItemType = itemType;
      this.ParentPath = parentPath;

      if (!string.IsNullOrEmpty(pathData))
        this.PathData = pathData;

      if (itemType == ItemTypes.Directory)
        this.Name = this.Name.Trim().TrimEnd('\\');
      }

    public string Name { get; set; }

    public string Path { get; set; }

    public string Type { get; set; }

    public IconTypes IconType { get; set; }

    public ItemTypes ItemType { get; set; }

    public string ParentPath { get; set; }

    public ImageSource ImageSource
      {
      get
        {
        return _imageSource;
        }//end get
      set
        {
        _imageSource = value;
        // Assigning even null marks the item as image-based, so whichever of ImageSource or
        // PathData was set last decides the icon.
        this.IconType = IconTypes.Image;
        }
      }

    public Visibility ImageVisible
      {
      get
        {
        // Derived on every read from IconType, so it follows whichever icon setter ran last.
        return this.IconType == IconTypes.Image ? Visibility.Visible : Visibility.Collapsed;
        }
      }

    public string PathData
      {
      get { return _pathData; }
      set
        {
        _pathData = value;
        // Assigning here switches the item to the vector path icon and hides any image icon
        // through ImageVisible.
        this.IconType = IconTypes.Path;
        }
      }

    public Visibility PathVisible
      {
      get
        {
        return this.IconType == IconTypes.Path ? Visibility.Visible : Visibility.Collapsed;
        }
      }

    public System.Windows.Shapes.Path PathShape { get; set; }

    public string DateModified { get; set; }

    public string Size { get; set; }

    public System.Windows.Controls.TreeViewItem TreeItem { get; set; }
    }
  }

/*
 * Lets the user browse folders and pick files or a folder, then writes the choice back into the
 * caller's FileDialogItem. The constructor sets up the filters first, then the root folders, then
 * the starting folder. That order matters because ShowFolder reads the selected filter to decide
 * which files to list. The tree and the file list work apart: choosing a tree node,
 * double-clicking a folder, Up or the filter box each call ShowFolder, which swaps the list and
 * sets _currentPath. OkButton_Click turns the typed or selected name into paths and hands them to
 * Finish, which closes the dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    /// <summary>
    /// The program's file picker. It opens at FileDialogItem.InitialDirectory (else Documents),
    /// lists the folders and the files that fit the chosen filter ("Name|*.a;*.b|..."), and on OK
    /// fills FileName and FileNames (the folder for FileDialogTypes.Folder) and returns true.
    /// </summary>
    public partial class FileDialogView : Window
    {
        /// <summary>
        /// Path data passed to each FileItem as its icon; drives and folders share the first one.
        /// </summary>
        private const string FolderIcon = "M0,1 L4,1 5,2 10,2 10,8 0,8Z";
        private const string FileIcon = "M0,0 L5,0 7,2 7,9 0,9Z";
        /// <summary>
        /// A string child marks a tree node whose subfolders are not loaded yet; TreeItem_Expanded
        /// knows it only because it is a string, so real children must be TreeViewItems.
        /// </summary>
        private const string Placeholder = "...";
        private readonly FileDialogItem _fileDialogItem;
        /// <summary>
        /// Pairs of display name and patterns, kept in the order of the filter text; the combo box
        /// binds to this list, so its SelectedItem is always one of these pairs.
        /// </summary>
        private readonly List<KeyValuePair<string, string[]>> _filters = new();
        /// <summary>
        /// Stays null until ShowFolder first succeeds, so the SelectionChanged raised while
        /// LoadFilters sets SelectedIndex shows nothing.
        /// </summary>
        private string _currentPath;

        public FileDialogView(FileDialogItem fileDialogItem)
        {
            InitializeComponent();
            _fileDialogItem = fileDialogItem;
            Title = AppUtils.GetLocalString("Str" + fileDialogItem.FileDialogType, fileDialogItem.FileDialogType.ToString());
            filesListView.SelectionMode = fileDialogItem.MultiSelect ? SelectionMode.Extended : SelectionMode.Single;
            fileNameTextBox.Text = fileDialogItem.SaveName;
            // Must run before ShowFolder, which casts filterComboBox.SelectedItem and would fail
            // with no selection.
            LoadFilters();
            LoadRoots();
            // A missing or null InitialDirectory falls back to Documents.
            ShowFolder(Directory.Exists(fileDialogItem.InitialDirectory) ? fileDialogItem.InitialDirectory
                : Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments));
        }

        public FileDialogView(FileDialogItem fileDialogItem, Window owner) : this(fileDialogItem)
        {
            Owner = owner;
        }

        /// <summary>
        /// "Text|*.txt|All|*.txt;*.log" gives (Text, [*.txt]) and (All, [*.txt, *.log]).
        /// </summary>
        private void LoadFilters()
        {
            var parts = (_fileDialogItem.Filter ?? "").Split('|');
            // Steps in pairs and drops an odd last part: "A|*.a|B" gives only (A, [*.a]).
            for (int i = 0; i + 1 < parts.Length; i += 2)
                _filters.Add(new KeyValuePair<string, string[]>(parts[i].Trim(), parts[i + 1].Split(';').Select(p => p.Trim()).ToArray()));
            // An empty filter, or one with no '|', ends up with the single ALL pair, so a
            // selection always exists.
            if (_filters.Count == 0)
                _filters.Add(new KeyValuePair<string, string[]>("ALL", new[] { "*.*" }));
            filterComboBox.ItemsSource = _filters;
            // LastFilter picks the last pair; otherwise the first.
            filterComboBox.SelectedIndex = _fileDialogItem.LastFilter ? _filters.Count - 1 : 0;
            if (_fileDialogItem.FileDialogType == FileDialogTypes.Folder)
                filterComboBox.Visibility = Visibility.Collapsed;
        }

        private void LoadRoots()
        {
            foreach (var folder in new[] { Environment.SpecialFolder.Desktop, Environment.SpecialFolder.MyDocuments, Environment.SpecialFolder.MyPictures })
            {
                var path = Environment.GetFolderPath(folder);
                if (Directory.Exists(path))
                    AddTreeItem(foldersTreeView.Items, new FileItem(Path.GetFileName(path), path, ItemTypes.Directory, FolderIcon, ""));
            }
            // IsReady leaves out drives with no media, whose RootDirectory could not be read.
            foreach (var drive in DriveInfo.GetDrives().Where(d => d.IsReady))
                AddTreeItem(foldersTreeView.Items, new FileItem(drive.Name, drive.RootDirectory.FullName, ItemTypes.Drive, FolderIcon, ""));
        }

        /// <summary>
        /// A folder's subfolders are read when it is first expanded; until then it holds a
        /// placeholder so that it can expand.
        /// </summary>
        private void AddTreeItem(ItemCollection items, FileItem fileItem)
        {
            var treeItem = new TreeViewItem { Header = fileItem.Name, Tag = fileItem };
            treeItem.Items.Add(Placeholder);
            treeItem.Expanded += TreeItem_Expanded;
            fileItem.TreeItem = treeItem;
            items.Add(treeItem);
        }

        private void TreeItem_Expanded(object sender, RoutedEventArgs e)
        {
            var treeItem = (TreeViewItem)sender;
            // Loads only on the first expansion, while the placeholder is the only child; later
            // expansions return here.
            if (treeItem.Items.Count != 1 || !(treeItem.Items[0] is string))
                return;
            // Cleared before reading, so a folder that fails to read stays empty and is not tried
            // again.
            treeItem.Items.Clear();
            var fileItem = (FileItem)treeItem.Tag;
            try
            {
                foreach (var directory in new DirectoryInfo(fileItem.Path).GetDirectories().OrderBy(d => d.Name))
                {
                    var child = new FileItem(directory.Name, directory.FullName, ItemTypes.Directory, FolderIcon, fileItem.Path);
                    fileItem.Items.Add(child);
                    AddTreeItem(treeItem.Items, child);
                }
            }
            catch (Exception ex)
            {
                LogUtils.Log(ex);
            }
        }

        private void ShowFolder(string path)
        {
            try
            {
                var directory = new DirectoryInfo(path);
                var items = new List<FileItem>();
                // Folders come first, then files, each group sorted by name.
                foreach (var folder in directory.GetDirectories().OrderBy(d => d.Name))
                    items.Add(new FileItem(folder.Name, folder.FullName, ItemTypes.Directory, FolderIcon, path) { DateModified = folder.LastWriteTime.ToString("g") });
                if (_fileDialogItem.FileDialogType != FileDialogTypes.Folder)
                {
                    var patterns = ((KeyValuePair<string, string[]>)filterComboBox.SelectedItem).Value;
                    // Overlapping patterns such as *.txt and *.* return a file twice, and
                    // DistinctBy keeps one. Size rounds up: 0 bytes gives 0 KB, 1 byte gives 1 KB,
                    // 1025 bytes gives 2 KB.
                    foreach (var file in patterns.SelectMany(p => directory.GetFiles(p)).DistinctBy(f => f.FullName).OrderBy(f => f.Name))
                        items.Add(new FileItem(file.Name, file.FullName, ItemTypes.File, FileIcon, path) { DateModified = file.LastWriteTime.ToString("g"), Size = (file.Length + 1023) / 1024 + " KB" });
                }
                // Set only after listing succeeds, so a folder that cannot be read leaves the
                // previous folder current and shown.
                _currentPath = directory.FullName;
                pathTextBlock.Text = _currentPath;
                filesListView.ItemsSource = items;
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        private List<FileItem> SelectedFiles()
        {
            // Selected folders are left out; only files count as a selection.
            return filesListView.SelectedItems.Cast<FileItem>().Where(i => i.ItemType == ItemTypes.File).ToList();
        }

        private void FoldersTreeView_SelectedItemChanged(object sender, RoutedPropertyChangedEventArgs<object> e)
        {
            // NewValue can be null when the selection clears, and the type test skips that.
            if (e.NewValue is TreeViewItem treeItem)
                ShowFolder(((FileItem)treeItem.Tag).Path);
        }

        private void FilterComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (_currentPath != null)
                ShowFolder(_currentPath);
        }

        private void UpButton_Click(object sender, RoutedEventArgs e)
        {
            // GetParent returns null at a root such as C:\, so Up does nothing there.
            var parent = Directory.GetParent(_currentPath);
            if (parent != null)
                ShowFolder(parent.FullName);
        }

        private void FilesListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            var files = SelectedFiles();
            // The "; " joined text is what OkButton_Click compares against to tell a list
            // selection from a typed name.
            if (files.Count > 0)
                fileNameTextBox.Text = string.Join("; ", files.Select(i => i.Name));
        }

        private void FilesListView_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // A double-click on empty space leaves no selected item.
            if (filesListView.SelectedItem is not FileItem item)
                return;
            if (item.ItemType == ItemTypes.File)
                OkButton_Click(sender, e);
            else
                ShowFolder(item.Path);
        }

        /// <summary>
        /// A folder name typed or chosen opens that folder, except when a folder is asked for. A
        /// saved name without extension takes the first one of the filter.
        /// </summary>
        private void OkButton_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                var type = _fileDialogItem.FileDialogType;
                if (type == FileDialogTypes.Folder)
                {
                    // Only folders are listed in this mode, so a selected item is a folder; with
                    // none selected, the current folder is the choice.
                    var folder = filesListView.SelectedItem is FileItem item ? item.Path : _currentPath;
                    Finish(new List<string> { folder });
                    return;
                }

                var name = fileNameTextBox.Text.Trim();
                if (name.Length == 0)
                    return;
                // A rooted name replaces _currentPath in Path.Combine, so a full path typed here
                // is used as it is.
                var path = Path.Combine(_currentPath, name);
                if (Directory.Exists(path))
                {
                    // The box is cleared so the folder's name is not taken as a file name inside
                    // that folder.
                    fileNameTextBox.Text = string.Empty;
                    ShowFolder(path);
                    return;
                }

                if (type == FileDialogTypes.Save)
                {
                    // "report" with filter *.txt becomes "report.txt"; with *.* it stays "report".
                    if (!Path.HasExtension(path))
                        path += GetFilterExtension();
                    Finish(new List<string> { path });
                    return;
                }

                var selected = SelectedFiles();
                // The selection wins only while the text still equals the joined selected names;
                // otherwise the text is one path, even when it holds "; ".
                var files = selected.Count > 0 && name == string.Join("; ", selected.Select(i => i.Name))
                    ? selected.Select(i => i.Path).ToList() : new List<string> { path };
                // Stops at the first missing file and reports it by its full path.
                var missing = files.FirstOrDefault(f => !File.Exists(f));
                if (missing != null)
                {
                    MessageView.Show(this, AppUtils.GetLocalString("StrUnableToFindFile", "Unable to find the file") + " " + missing, MessageTypes.Error);
                    return;
                }
                Finish(files);
            }
            catch (Exception ex)
            {
                MessageView.Show(this, ex);
            }
        }

        /// <summary>
        /// "*.png" gives ".png"; "*.*" gives nothing.
        /// </summary>
        private string GetFilterExtension()
        {
            var pattern = ((KeyValuePair<string, string[]>)filterComboBox.SelectedItem).Value.FirstOrDefault() ?? "";
            var extension = Path.GetExtension(pattern);
            // Path.GetExtension of "*.*" is ".*", which is rejected; an empty pattern gives "".
            return extension.Contains('*') ? string.Empty : extension;
        }

        private void Finish(List<string> files)
        {
            _fileDialogItem.FileNames = files;
            // files always holds at least one path here, so FileName is the first one.
            _fileDialogItem.FileName = files[0];
            // Setting DialogResult closes the window and makes ShowDialog return true.
            DialogResult = true;
        }
    }
}

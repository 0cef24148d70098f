/*
 * A dialog that asks for a file path and a delimiter and, when OK is pressed with both filled in,
 * writes them into the ImportArgs object its caller passed in. The caller reads that object after
 * ShowDialog returns true; closing the dialog any other way leaves it unchanged.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using TypingTutor.Utils;

namespace TypingTutor.Views
{
    public partial class ImportView : Window
    {
        #region Private fields

        /// <summary>
        /// The caller's object; this dialog writes results into it instead of returning them.
        /// </summary>
        private ImportArgs _importArgs;

        #endregion


        #region Public and private fields, properties, constructor and destructor

        public ImportView(ImportArgs importArgs)
        {
            InitializeComponent();

            _importArgs = importArgs;
        }

        #endregion


        #region Methods

        private void AdjustWindowSize()
        {
            if (WindowState == WindowState.Maximized)
                WindowState = WindowState.Normal;
            else
                WindowState = WindowState.Maximized;
        }

        #endregion


        #region Event methods

        private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Drags only on a single left click; unlike the other windows, a double-click here
            // does not toggle the window size.
            if (e.ChangedButton == MouseButton.Left && e.ClickCount < 2)
            {
                DragMove();
            }
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult false makes the caller's ShowDialog return false, so the caller
            // ignores ImportArgs.
            DialogResult = false;
            Close();
        }

        private void MenuButton_Click(object sender, RoutedEventArgs e)
        {
            {
                var menu = System.Windows.Controls.ContextMenuService.GetContextMenu(sender as DependencyObject);
                if (menu == null)
                    return;

                menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom;
                menu.PlacementTarget = sender as UIElement;
                menu.IsOpen = true;
            }
        }

        private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
        {
            MenuButton_Click(sender, e);
            e.Handled = true;
        }

        private void ImportPathButton_Click(object sender, RoutedEventArgs e)
        {
            FileDialogItem fileDialogItem = new FileDialogItem(FileDialogTypes.Open, "ALL|*.*", false, "");
            FileDialogView fileDialog = new FileDialogView(fileDialogItem, this);
            var result = fileDialog.ShowDialog();

            if (result != null && result == true)
            {
                pathTextBox.Text = fileDialogItem.FileName;
            }
        }

        private void OKButton_Click(object sender, RoutedEventArgs e)
        {
            // Both fields must hold more than whitespace; otherwise OK does nothing and the dialog
            // stays open.
            if (string.IsNullOrWhiteSpace(pathTextBox.Text) || string.IsNullOrWhiteSpace(delimiterComboBox.Text))
                return;

            _importArgs.ImportPath = pathTextBox.Text;
            _importArgs.Delimiter = delimiterComboBox.Text.ToString();
            // Setting DialogResult to true also closes the dialog and makes ShowDialog return true
            // to the caller.
            DialogResult = true;
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                if (this != null)
                {
                    Owner = null;
                }
            }
            catch
            { }
        }

        #endregion
    }

    /// <summary>
    /// Carries the chosen path and delimiter from ImportView back to its caller.
    /// </summary>
    public class ImportArgs
    {
        public string ImportPath { get; set; }
        public string Delimiter { get; set; }
    }
}

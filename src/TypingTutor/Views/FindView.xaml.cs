/*
 * A find and replace window that raises FindReplaceEvent and does no searching itself. The
 * constructor shows or hides the replace rows. The Find, Replace and Replace All buttons each copy
 * the current text boxes and check boxes into a new FindReplaceArgs. The remaining handlers serve
 * the custom title bar: dragging, toggling maximize, minimizing, closing and opening the menu
 * button's context menu.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace TypingTutor.Views
  {
  public partial class FindView : Window
    {
    public event EventHandler<FindReplaceArgs> FindReplaceEvent;

    public FindView (bool replace)
      {
      InitializeComponent();

      // Set Replace visibilty
      ShowReplace(replace);
      }// end constructor

    /// <summary>
    /// Zero-height rows hide the replace controls in plain find mode, while Auto rows size to their
    /// content.
    /// </summary>
    private void ShowReplace (bool replace)
      {
      if (replace)
        {
        replaceRow1.Height = GridLength.Auto;
        replaceRow2.Height = GridLength.Auto;
        replaceRow3.Height = GridLength.Auto;
        replaceRow4.Height = GridLength.Auto;
        }
      else
        {
        replaceRow1.Height = new GridLength(0);
        replaceRow2.Height = new GridLength(0);
        replaceRow3.Height = new GridLength(0);
        replaceRow4.Height = new GridLength(0);
        }
      }//end ShowReplace

    private void FindReplace (FindReplaceTypes findReplaceType)
    {
      // IsChecked is a nullable bool, so comparing it with true turns an unset or indeterminate
      // box into false.
      var args = new FindReplaceArgs
        {
          FindString = this.findTextBox.Text,
          ReplaceString = this.replaceTextBox.Text,
          FindReplaceType = findReplaceType,
          Down = this.downCheckBox.IsChecked == true,
          RegularExp = this.regexCheckBox.IsChecked == true,
          WholeWord = this.wholeCheckBox.IsChecked == true,
          MatchCase = this.caseCheckBox.IsChecked == true
        };

      // With no subscriber nothing happens, and the window keeps no search state between clicks.
      this.FindReplaceEvent?.Invoke(this, args);
    }//end FindReplace

    private void AdjustWindowSize() {
      if (WindowState == WindowState.Maximized) {
        WindowState = WindowState.Normal;
      } else {
        WindowState = WindowState.Maximized;
      }
    }

    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e) {
      // DragMove works only while the left button is held, so other buttons are ignored; a double
      // click toggles maximize instead of dragging.
      if (e.ChangedButton == MouseButton.Left) {
        if (e.ClickCount == 2) {
          AdjustWindowSize();
        } else {
          DragMove();
        }
      }
    }

    private void MaximizeButton_Click(object sender, RoutedEventArgs e) {
      AdjustWindowSize();
    }

    private void MinimizeButton_Click(object sender, RoutedEventArgs e) {
      this.WindowState = System.Windows.WindowState.Minimized;
    }

    private void CloseButton_Click(object sender, RoutedEventArgs e) {
      Close();
    }

    private void MenuButton_Click(object sender, RoutedEventArgs e) {
      // Opens the context menu attached to the clicked element, placed to its right; an element
      // without one does nothing.
      var menu = ContextMenuService.GetContextMenu(sender as DependencyObject);
      if (menu is null)
        return;

      menu.Placement = System.Windows.Controls.Primitives.PlacementMode.Right;
      menu.PlacementTarget = sender as UIElement;
      menu.IsOpen = true;
    }

    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e) {
      MenuButton_Click(sender, e);
      // Marking the event handled stops it from routing further once the menu is open.
      e.Handled = true;
    }

    private void Window_Loaded(object sender, RoutedEventArgs e) {
    }

    private void FindButton_Click(object sender, RoutedEventArgs e) {
      FindReplace(FindReplaceTypes.Find);
    }

    private void ReplaceButton_Click(object sender, RoutedEventArgs e) {
      FindReplace(FindReplaceTypes.Replace);
    }

    private void ReplaceAlleButton_Click(object sender, RoutedEventArgs e) {
      FindReplace(FindReplaceTypes.ReplaceAll);
    }
  } // end class
  }//end namespace

/*
 * A modal text-input dialog. The static Show opens it with a title and a single-line or multi-line
 * box, then blocks until it closes. It returns the typed text only when the user confirms. The
 * confirm handler copies non-blank text into InputText before setting DialogResult, which is what
 * Show checks. Any other close yields an empty string.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Threading;

namespace TypingTutor.Views;

public partial class InputView : Window, IComponentConnector
{
    private string _inputText = "";

    public InputView()
    {
        InitializeComponent();
    }

    public string InputText
    {
        get
        {
            return _inputText;
        }
        set
        {
            _inputText = value;
        }
    }

    public static string Show(Window owner, string title, bool multiLine = true)
    {
        var w = new InputView();

        // A null owner leaves the dialog unowned instead of failing.
        if (owner != null)
        {
            w.Owner = owner;
        }

        w.titleTextBlock.Text = title;
        if (multiLine)
        {
            w.inputTextBox.AcceptsReturn = true;
        }
        else
        {
            w.inputTextBox.AcceptsReturn = false;
            // Single-line mode also fixes the box at height 30.
            w.inputTextBox.Height = 30;
        }
        // Only true counts as confirmation; false and null both fall through to the empty string.
        var isOk = w.ShowDialog();

        if (isOk == true)
        {
            return w.InputText;
        }

        return string.Empty;
    }

    void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        if (e.ChangedButton == MouseButton.Left)
        {
            DragMove();
        }
    }

    void YesButton_Click(object sender, RoutedEventArgs e)
    {
        // String check
        if (string.IsNullOrWhiteSpace(inputTextBox.Text))
        {
            // Blank or whitespace-only input keeps the dialog open, because DialogResult stays
            // unset.
            return;
        }

        InputText = inputTextBox.Text;

        // Setting DialogResult closes the dialog and makes ShowDialog return true.
        DialogResult = true;
    }


    void NoButton_Click(object sender, RoutedEventArgs e)
    {
        DialogResult = false;
    }

    void Window_Loaded(object sender, RoutedEventArgs e)
    {
        try
        {
            if (inputTextBox != null)
            {
                // Focusing on load lets typing start at once; any failure here is swallowed.
                inputTextBox.Focus();
            }
        }
        catch
        {
            // Ignore
        }
    }

    void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
        try
        {
            if (this != null)
            {
                Owner = null;
            }
        }
        catch
        {
            // Ignore
        }
    }
}

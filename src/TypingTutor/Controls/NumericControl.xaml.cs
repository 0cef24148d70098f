/*
 * An integer spin control whose Value dependency property is stepped by one from the Up and Down
 * keys, the mouse wheel and the up and down buttons. Typed and pasted text is filtered so that
 * only digits, control characters and leading minus signs get through. When the box is left blank
 * its text is reset to "0", and each text change is re-raised as the control's own TextChanged
 * event.
 */
using System;
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;


namespace TypingTutor.Controls;

/// Interaction logic for NumericControl.xaml

public partial class NumericControl : UserControl
{
    public event TextChangedEventHandler TextChanged;

    public NumericControl()
    {
        InitializeComponent();

        // Gives Value a local value of zero once the visual tree exists.
        Value = 0;
    }

    #region Properties

    /// <summary>
    /// Binds two-way by default, so a binding on Value writes key, wheel and button changes back to
    /// its source without Mode=TwoWay.
    /// </summary>
    public static readonly DependencyProperty ValueProperty = DependencyProperty.Register("Value", typeof(int), typeof(NumericControl), new FrameworkPropertyMetadata(0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnValueChanged));
    public int Value
    {
        get { return (int)GetValue(ValueProperty); }
        set { SetValue(ValueProperty, value); }
    }

    private static void OnValueChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
    }

    /// <summary>
    /// Defaults to Silver. Changes go through OnButtonBackgroundChanged, which calls the CLR setter
    /// so both buttons get the brush.
    /// </summary>
    public static readonly DependencyProperty ButtonBackgroundBrushProperty = DependencyProperty.Register("ButtonBackgroundBrush", typeof(Brush), typeof(NumericControl), new FrameworkPropertyMetadata(System.Windows.Media.Brushes.Silver, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnButtonBackgroundChanged));
    public Brush ButtonBackgroundBrush
    {
        get { return (Brush)GetValue(ButtonBackgroundBrushProperty); }
        set { SetValue(ButtonBackgroundBrushProperty, value);
            upBtn.Background = value;
            downBtn.Background = value;
        }
    }

    private static void OnButtonBackgroundChanged(DependencyObject obj, DependencyPropertyChangedEventArgs e)
    {
        // A null brush is ignored, so the buttons keep their current background.
        if (e.NewValue == null) { return; }
        (obj as NumericControl).ButtonBackgroundBrush = (Brush)e.NewValue; 
    }

    #endregion  //Properties

    private void OnKeyDown(object sender, KeyEventArgs args)
    {
        #region try ...

        try
        {
            if (args.Key == Key.Up)
            {
                Value++;
            }
            else if (args.Key == Key.Down)
            {
                Value--;
            }
        }
        catch { }

        #endregion  //try ...
    }

    private void OnMouseWheel(object sender, MouseWheelEventArgs e)
    {
        #region try ...

        try
        {
            // Dividing Delta by its absolute value gives one step per event whatever the
            // magnitude: 120 gives +1 and -240 gives -1. A zero Delta throws, and the empty catch
            // swallows it.
            Value += e.Delta / Math.Abs(e.Delta);
        }
        catch { }

        #endregion  //try ...
    }

    private bool IsTextAllowed(string text)
    {
        #region try ...

        try
        {
            // Leading minus signs are stripped before the digit check. For example, "-12" becomes
            // "12" and passes, while "1-2" fails on its '-'.
            if (text.StartsWith("-"))
            {
                text = text.TrimStart('-');
            }

            foreach (var ch in text.ToCharArray())
            {
                // Control characters pass so that characters such as backspace, when delivered as
                // text, are not blocked.
                if (!Char.IsDigit(ch) && !Char.IsControl(ch))
                {
                    return false;
                }
            }
        }
        catch
        {
            return false;
        }
        return true;

        #endregion  //try ...
    }

    private void OnPreviewTextInput(object sender, TextCompositionEventArgs e)
    {
        #region try ...

        try
        {
            // Marking the event handled stops the composition reaching the TextBox, so rejected
            // characters never appear.
            e.Handled = !IsTextAllowed(e.Text);
        }
        catch { }

        #endregion  //try ...
    }

    private void OnTextPasting(object sender, DataObjectPastingEventArgs e)
    {
        #region try ...

        try
        {
            if (e.DataObject.GetDataPresent(typeof(string)))
            {
                string text = (string)e.DataObject.GetData(typeof(string));
                if (!IsTextAllowed(text))
                {
                    e.CancelCommand();
                }
            }
            else
            {
                // Data with no string form is refused outright.
                e.CancelCommand();
            }
        }
        catch { }

        #endregion  //try ...
    }

    private void onTextChanged(object sender, TextChangedEventArgs e)
    {
        var box = (sender as TextBox);
        // Setting Text raises this handler again, and that second pass sees "0" and leaves it.
        if(string.IsNullOrWhiteSpace(box.Text)) { 
            box.Text = "0";
        }
        // Re-raised with this control as sender instead of the inner TextBox.
        TextChanged?.Invoke(this, e);   //raise event
    }

    private void onTextFocus(object sender, RoutedEventArgs e)
    {
        var txtBx = sender as TextBox;

        // Queued on the dispatcher so SelectAll runs after the focus change has been handled.
        txtBx.Dispatcher.BeginInvoke(new Action(() => {
            txtBx.SelectAll();
        }));
    }

    private void upBtn_Click(object sender, RoutedEventArgs e)
    {
        #region try ...

        try
        {
            // The buttons step Value exactly as the arrow keys do.
            Value++; 
        }
        catch { }

        #endregion  //try ...
    }

    private void downBtn_Click(object sender, RoutedEventArgs e)
    {
        #region try ...

        try
        {
            Value--;
        }
        catch { }

        #endregion  //try ...
    }

    private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
    {
        
    }
}

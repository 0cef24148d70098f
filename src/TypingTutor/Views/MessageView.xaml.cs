using System;
using System.Windows;
using System.Windows.Media.Imaging;
using TypingTutor.Utils;

namespace TypingTutor.Views;

/// <summary>
/// A common message view 
/// </summary>
public partial class MessageView : Window
{
    /// <summary>
    /// Shared by every instance: Show resets it before each dialog and reads it after ShowDialog
    /// returns, so it holds the button click of that dialog, or None if none was clicked.
    /// </summary>
    private static MessageResults _messageResult;
    public MessageView()
    {
        InitializeComponent();
    }

    public MessageView(string message, MessageTypes messageType = MessageTypes.Message) : this()
    {
        // Only the Yes button stays visible by default; each branch below shows the extra buttons
        // its type needs.
        NoButton.Visibility = CancelButton.Visibility = Visibility.Collapsed;
        if (messageType == MessageTypes.Critical)
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrCrtical", "Crtical Error");
            string dealWithIssue = AppUtils.GetLocalString("StrUnHandledException", "Unhandled critical exception occurred");
            messageTextBox.Text = dealWithIssue;
            // For Critical, the caller's text goes into the scrollable error box, and the main
            // text is a fixed notice.
            errorTextBox.Text = message;
            // Here Yes means Submit and No means Close; ShowFeedback opens the feedback form only
            // on Yes.
            YesButton.Content = AppUtils.GetLocalString("StrSubmit", "Submit");
            NoButton.Content = AppUtils.GetLocalString("StrClose", "Close");
            errorTextBox.Visibility = NoButton.Visibility = Visibility.Visible;
            Application app = Application.Current;
            // TryFindResource returns null when the key is missing, and the cast gives null for a
            // non-bitmap resource, so the icon is just left empty.
            MessageImage.Source = app.TryFindResource("ImgError") as BitmapImage;
        }
        else if (messageType == MessageTypes.Error)
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrError", "Error");
            messageTextBox.Text = message;
            Application app = Application.Current;
            MessageImage.Source = app.TryFindResource("ImgError") as BitmapImage;
        }
        else if (messageType == MessageTypes.Alert)
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrAlert", "Alert");
            messageTextBox.Text = message;
            Application app = Application.Current;
            MessageImage.Source = app.TryFindResource("ImgAlert") as BitmapImage;
        }
        else if (messageType == MessageTypes.Question)
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrSelect", "Select");
            messageTextBox.Text = message;
            Application app = Application.Current;
            MessageImage.Source = app.TryFindResource("ImgQuestion") as BitmapImage;
            YesButton.Content = AppUtils.GetLocalString("StrYes", "Yes");
            NoButton.Content = AppUtils.GetLocalString("StrNo", "No");
            NoButton.Visibility = Visibility.Visible;
        }
        else if (messageType == MessageTypes.Options)
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrSelect", "Select");
            messageTextBox.Text = message;
            Application app = Application.Current;
            MessageImage.Source = app.TryFindResource("ImgQuestion") as BitmapImage;
            YesButton.Content = AppUtils.GetLocalString("StrYes", "Yes");
            NoButton.Content = AppUtils.GetLocalString("StrNo", "No");
            CancelButton.Content = AppUtils.GetLocalString("StrCancel", "Cancel");
            NoButton.Visibility = CancelButton.Visibility = Visibility.Visible;
        }
        else
        {
            titleTextBox.Text = AppUtils.GetLocalString("StrMessage", "Message");
            messageTextBox.Text = message;
            Application app = Application.Current;
            MessageImage.Source = app.TryFindResource("ImgMessage") as BitmapImage;
        }
    }

    /// <summary>
    /// Drags the window to a new position when the left mouse button is pressed
    /// </summary>
    private void TitleBar_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
    {
        //If the mouse button is left execute the window move    
        if (e.ChangedButton == System.Windows.Input.MouseButton.Left)
        { this.DragMove(); }
    }

    private void YesButton_Click(object sender, RoutedEventArgs e)
    {
        _messageResult = MessageResults.Yes;
        this.Close();
    }


    private void NoButton_Click(object sender, RoutedEventArgs e)
    {
        _messageResult = MessageResults.No;
        this.Close();
    }

    private void CancelButton_Click(object sender, RoutedEventArgs e)
    {
        _messageResult = MessageResults.Cancel;
        this.Close();
    }

    /// <summary>
    /// Detaches from the owner while closing. Any failure is swallowed so the close still goes
    /// ahead.
    /// </summary>
    private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
    {
        try
        {
            if (this != null)
            {
                this.Owner = null;
            }
        }
        catch
        {
        }
    }

    /// <summary>
    /// Initializes the specified MessageView window as a fixed-size managed child window with the given text and title and displays it. 
    /// If the view cannot be displayed, a standard message box is shown instead.
    /// </summary>
    /// <param name="owner">Parent window that owns this window</param>
    /// <param name="message">Text to be displayed in the child window's message box</param>
    /// <param name="messageType">A MessageTypes that represents the type of MessageView view to show.</param>
    /// <returns>
    /// A <see cref="MessageResults" /> indicating the button the user clicked.
    /// <para>Question MessageView - MessageResults.Yes if yes button clicked, MessageResults.No if no button clicked.</para>
    /// <para>Options MessageView - MessageResults.Yes if yes button clicked, MessageResults.No if no button clicked, MessageResults.Cancel if cancel has been clicked.</para>
    /// </returns>
    /// <example>
    /// <code>
    ///	try
    ///	{
    ///		MessageView.Show(this, "Something wrong here...", MessageTypes.Error);
    ///	}
    ///	catch (SystemException exception)
    ///	{
    ///		MessageView.Show(exception);
    ///	}
    /// </code>
    /// </example>
    public static MessageResults Show(Window owner, string message, MessageTypes messageType = MessageTypes.Message)
    {
        try
        {
            MessageView messageView = new (message: message, messageType: messageType);

            // A null owner is allowed; the dialog then has no owner.
            if (owner != null)
            {
                messageView.Owner = owner;
            }

            // Blocks until a button handler calls Close. The result can only be read after this
            // returns.
            _messageResult = MessageResults.None;
            messageView.ShowDialog();
            return _messageResult;
        }
        catch 
        {
            // Retries without an owner, in case the first attempt failed because of the owner
            // window.
            try
            {
                MessageView messageview = new (message: message, messageType: messageType);
                _messageResult = MessageResults.None;
                messageview.ShowDialog();
                return _messageResult;
            }
            catch
            {
                // Last resort when neither custom dialog could open. The answer then comes from
                // the system box.
                return ShowMessageBox(message, messageType);
            }
        }
    }


    /// <summary>
    /// Feedback is offered only for Critical messages, and only if the user picked Submit.
    /// </summary>
    public static MessageResults Show(Window owner, string message, MessageTypes messageType,bool feedback)
    {
        MessageResults messageResults = Show(owner, message, messageType);
        if (messageType == MessageTypes.Critical)
        {
            ShowFeedback(owner,new Exception(message), messageResults);
        }
        return messageResults;
    }
    public static MessageResults Show(Window? owner, Exception ex)
    {
        // Logged before anything is shown, so the error is recorded whatever the user answers or
        // however the dialog fails.
        LogUtils.Log(ex);
        MessageResults messageResults=Show(owner,ex.Message,MessageTypes.Critical);
        ShowFeedback(owner, ex,messageResults);
         return messageResults;
    }

    public static MessageResults Show(Exception exception)
    {
        return Show(null, exception);
    }

    public static void ShowFeedback(Window? owner, Exception exception,MessageResults messageResults)
    {
            if (messageResults == MessageResults.Yes)
            {
                FeedbackView feedback = new(exception);
                // Only a loaded owner is attached; an unloaded or closed window cannot own the
                // feedback form.
                if (owner != null && owner.IsLoaded)
                {
                     feedback.Owner = owner;
                }
                try
                {
                    feedback.ShowDialog();
                }
                catch
                {
                 // Retries as an unowned window if showing with the owner fails. A second failure
                 // propagates to the caller.
                 feedback.Owner= null;
                 feedback.ShowDialog();
                }
             }
    }

    /// <summary>
    /// Shows the message in a standard system message box.
    /// </summary>
    /// <param name="message">message text to be displayed</param>
    /// <param name="messageType">message type</param>
    /// <returns>messageview result</returns>
    public static MessageResults ShowMessageBox(string message, MessageTypes messageType = MessageTypes.Message)
    {
        // Message, Alert, Error and Critical only offer OK, so for these the result stays None.
        MessageResults messageResults = MessageResults.None;
        string appName = AppUtils.GetLocalString("StrAppTitle", "Sample Typing Tutor");

        if (messageType == MessageTypes.Critical)
        {

            System.Windows.MessageBox.Show(message, appName, MessageBoxButton.OK, MessageBoxImage.Error);
        }
        else if (messageType == MessageTypes.Error)
        {
            System.Windows.MessageBox.Show(message, appName, MessageBoxButton.OK, MessageBoxImage.Error);
        }
        else if (messageType == MessageTypes.Alert)
        {
            System.Windows.MessageBox.Show(message, appName, MessageBoxButton.OK, MessageBoxImage.Warning);
        }
        else if (messageType == MessageTypes.Question)
        {
            // Any answer other than Yes counts as No.
            if (System.Windows.MessageBox.Show(message, appName, MessageBoxButton.YesNo, MessageBoxImage.Warning) == MessageBoxResult.Yes)
            {
                messageResults = MessageResults.Yes;
            }
            else
            {
                messageResults = MessageResults.No;
            }
        }
        else if (messageType == MessageTypes.Options)
        {
            // Warning icon is used for both question types, matching Question above.
            MessageBoxResult result = System.Windows.MessageBox.Show(message, appName, MessageBoxButton.YesNoCancel, MessageBoxImage.Warning);
            if (result == MessageBoxResult.Yes)
            {
                messageResults = MessageResults.Yes;
            }
            else if (result == MessageBoxResult.No)
            {
                messageResults = MessageResults.No;
            }
            else
            {
                messageResults = MessageResults.Cancel;
            }

        }
        else
        {
            System.Windows.MessageBox.Show(message, appName, MessageBoxButton.OK, MessageBoxImage.Information);
        }

        return messageResults;
    }
}

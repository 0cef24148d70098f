/*
 * Shows a window for sending feedback, a contact request or an error report to the URL in the app
 * settings. The constructors set the feedback type and, for errors, the subject and message text.
 * When the window loads, InitializeProperties builds a diagnostic header and fills the header and
 * info text for that type. Submit validates the fields, shows a loading popup and posts the fields
 * as a form. The form then swaps to a success or failure panel, depending on whether the response
 * body contains "success".
 */
using System;
using System.IO;
using System.Net.Http;
using System.Collections.Generic;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Input;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media.Animation;

using TypingTutor.Utils;
using TypingTutor.Controls;
using TypingTutor.Properties;
using DataGridColumn = System.Windows.Controls.DataGridColumn;

namespace TypingTutor.Views;

public partial class FeedbackView : Window
{
    #region Enumeration

    /// <summary>
    /// Decides the header and info text, whether a sender address is required (Contact only), and
    /// the "mailtype" value sent, which is its name via ToString.
    /// </summary>
    public enum FeedbackTypes
    {
        Error,
        Feedback,
        Contact
    };

    #endregion

    #region Private Properties

    /// <summary>
    /// These strings are filled in InitializeProperties, which runs on Loaded, so they are empty
    /// before the window has loaded.
    /// </summary>
    private string _removeLinks;
    private Storyboard? _loadingAnimation = null;
    /// <summary>
    /// Set only in the constructors; the parameterless one keeps Feedback.
    /// </summary>
    private readonly FeedbackTypes _feedbackType = FeedbackTypes.Feedback;
    private string _email = string.Empty;
    private string _subject = string.Empty;
    private string _errorMessage = string.Empty;
    private string _invalidValue = string.Empty;
    private string _version = string.Empty;
    /// <summary>
    /// Prepended to the user's message text in the posted "message" field.
    /// </summary>
    private string _messageHeader = string.Empty;

    #endregion

    #region Constructors

    public FeedbackView()
    {
        InitializeComponent();
    }

    /// <summary>
    /// The subject gets only the exception's Message, while the body gets ToString, which includes
    /// the type and stack trace; the text boxes are filled from these later, in the Error branch of
    /// InitializeProperties.
    /// </summary>
    public FeedbackView(Exception exception)
    {
        InitializeComponent();

        _feedbackType = FeedbackTypes.Error;
        _subject = exception.Message;
        _errorMessage = exception.ToString();
    }

    /// <summary>
    /// Reads the whole log file as the message body; if reading fails, an error is shown and the
    /// subject and message stay empty, but the type is still Error.
    /// </summary>
    public FeedbackView(FileInfo fileInfo)
    {
        InitializeComponent();

        _feedbackType = FeedbackTypes.Error;

        try
        {
            string fileContents = File.ReadAllText(fileInfo.FullName);

            _errorMessage = fileContents;
            _subject = AppUtils.GetLocalString("StrLog", "Log") + "  " + AppUtils.GetLocalString("StrFile", "File");
        }
        catch (Exception exception)
        {
            MessageView.Show(this, exception);
        }
    }

    /// <summary>
    /// Sets the message box at once because, for Feedback and Contact, InitializeProperties never
    /// touches it; for Error it writes the same text again.
    /// </summary>
    public FeedbackView(FeedbackTypes feedbackType, string message)
    {
        InitializeComponent();

        _feedbackType = feedbackType;
        _errorMessage = message;
        messageTextBox.Text = message;
    }

    #endregion

    #region Methods

    /// <summary>
    /// Runs from Window_Loaded, so the named controls and the popup's resources already exist.
    /// </summary>
    private void InitializeProperties()
    {
        PopulateMessageHeader();

        _email = "you@youremail.com";
        _invalidValue = AppUtils.GetLocalString("StrInvalidValue", "Invalid value");
        _removeLinks = AppUtils.GetLocalString("StrRemoveLinks", "Remove links");

        // If the storyboard resource is missing, _loadingAnimation stays null and Start/Stop only
        // open and close the popup.
        if (animStackPanel.TryFindResource("loadingAnimation") is Storyboard loadingAnimation)
        {
            _loadingAnimation = loadingAnimation;
        }

        if (_feedbackType == FeedbackTypes.Feedback)
        {
            headerTextBox.Text = AppUtils.GetLocalString("StrFeedback", "Feedback");
            infoTextBox.Text = AppUtils.GetLocalString("StrSubmitFeedback", @"Please provide your feedback");
        }
        else if (_feedbackType == FeedbackTypes.Contact)
        {
            headerTextBox.Text = AppUtils.GetLocalString("StrContact", "Contact");
            infoTextBox.Text = AppUtils.GetLocalString("StrContact", "Contact");
            optionalTextBlock.Visibility = Visibility.Collapsed;
        }
        else
        {
            // Any type other than Feedback and Contact, i.e. Error, lands here and prefills the
            // subject and message from the constructor.
            headerTextBox.Text = AppUtils.GetLocalString("StrCrtical", "Crtical Error");

            string errorMessage = AppUtils.GetLocalString("StrUnHandledException", "Unhandled critical exception occurred");
            string submitMessage = AppUtils.GetLocalString("StrSubmitException", "Please submit the error");

            infoTextBox.Text = errorMessage + " " + submitMessage;

            subjectTextBox.Text = _subject;
            messageTextBox.Text = _errorMessage;
        }

        fromTextBox.Focus();
    }

    /// <summary>
    /// Builds "Key:value" lines one at a time; if a lookup throws, the exception is logged and the
    /// header keeps the lines added before it.
    /// </summary>
    private void PopulateMessageHeader()
    {
        try
        {            
            _messageHeader = "Inst:" + AppUtils.GetInstallation() + Environment.NewLine;
            _messageHeader = _messageHeader + "OS:" + AppUtils.GetOSVersion() + Environment.NewLine;
            _messageHeader = _messageHeader + "App Ver:" + AppUtils.GetVersion() + Environment.NewLine;
            _messageHeader = _messageHeader + "Theme:" + Settings.Default.SelectedTheme + Environment.NewLine;
            _messageHeader = _messageHeader + "Voice:" + Settings.Default.Voice + Environment.NewLine;
            _messageHeader = _messageHeader + "App Lang:" + Settings.Default.Language + Environment.NewLine;
            _messageHeader = _messageHeader + "Input Lang:" + LanguageUtils.CurrentInputLanguageName + Environment.NewLine;
            _messageHeader = _messageHeader + "Course:" + CourseUtils.SelectedCourse.Name + Environment.NewLine;
            _messageHeader = _messageHeader + "Keyboard:" + KeyboardUtils.SelectedKeyboard.Name + Environment.NewLine;
            // The dashed line plus a blank line separate the diagnostic lines from the user's own
            // text.
            _messageHeader = _messageHeader + "------------------------------------------------" + Environment.NewLine + Environment.NewLine;            
        }
        catch (Exception exception)
        {
            LogUtils.Log(exception);
        }
    }

    private void Start()
    {
        loadingPopup.IsOpen = true;
        if (_loadingAnimation != null)
        {
            _loadingAnimation.Begin();
        }
    }

    private void Stop()
    {
        loadingPopup.IsOpen = false;
        if (_loadingAnimation != null)
        {
            _loadingAnimation.Stop();
        }
    }

    private void Clear()
    {
        fromTextBox.Text = string.Empty;
        subjectTextBox.Text = string.Empty;
        messageTextBox.Text = string.Empty;
    }

    private void ShowLoading()
    {
        Start();
    }

    /// <summary>
    /// Matches case-insensitively anywhere in the body, so a body such as "OK: Success" counts as
    /// success; any other body shows the failure panel with an empty error text.
    /// </summary>
    private void ShowResponce(string html)
    {
        if (html.ToLower().IndexOf("success") >= 0)
        {
            ShowSuccess();
            return;
        }

        ShowFailed("");
    }

    /// <summary>
    /// Clears the inputs and leaves only the success grid visible.
    /// </summary>
    private void ShowSuccess()
    {
        Stop();
        Clear();
        failedGrid.Visibility = Visibility.Collapsed;
        formGrid.Visibility = Visibility.Collapsed;
        successGrid.Visibility = Visibility.Visible;
    }

    /// <summary>
    /// Copies the message into the trace box so the user can still copy or read it after the form
    /// grid is hidden.
    /// </summary>
    private void ShowFailed(string error = "")
    {
        Stop();
        
        traceTextBox.Text = messageTextBox.Text;
        errorTextBlock.Text = error;
        failedGrid.Visibility = Visibility.Visible;
        formGrid.Visibility = Visibility.Collapsed;
        successGrid.Visibility = Visibility.Collapsed;
    }

    /// <summary>
    /// Case-insensitive and matches inside longer words as well, since the pattern has no word
    /// boundaries.
    /// </summary>
    private bool HasBadWords(string message)
    {
        string pattern = @"(fuck|cunt|pussy|dick)";
        Regex regex = new Regex(pattern, RegexOptions.IgnoreCase);
        
        return regex.IsMatch(message);
    }
    
    private bool HasLinks(string message)
    {        
        return message.ToLower().IndexOf("http://") >= 0 || message.ToLower().IndexOf("https://") >= 0;
    }

    private bool Validate()
    {
        bool result = true;

        // Only Contact requires a sender; for the other types an empty sender is allowed, but a
        // non-empty one must still match the pattern below.
        if (_feedbackType == FeedbackTypes.Contact && string.IsNullOrWhiteSpace(fromTextBox.Text))
        {
            fromErrorProvider.Message = _invalidValue;
            result = false;
        }

        if (!string.IsNullOrWhiteSpace(fromTextBox.Text))
        {
            string pattern = @"^[^@\s]+@[^@\s]+\.[^@\s]+$";
            Regex regex = new(pattern, RegexOptions.IgnoreCase);
            if (!regex.IsMatch(fromTextBox.Text))
            {
                fromErrorProvider.Message = _invalidValue;
                result = false;
            }
        }

        if (string.IsNullOrWhiteSpace(subjectTextBox.Text))
        {
            subjectErrorProvide.Message = _invalidValue;
            result = false;
        }
        else if (HasBadWords(subjectTextBox.Text))
        {
            subjectErrorProvide.Message = _invalidValue;
            result = false;
        }
        else if (HasLinks(subjectTextBox.Text))
        {
            subjectErrorProvide.Message = _removeLinks;
            result = false;
        }
        
        if (string.IsNullOrWhiteSpace(messageTextBox.Text))
        {
            messageErrorProvide.Message = _invalidValue;
            result = false;
        }
        else if (HasBadWords(messageTextBox.Text))
        {
            messageErrorProvide.Message = _invalidValue;
            result = false;
        }
        else if (HasLinks(messageTextBox.Text))
        {
            messageErrorProvide.Message = _removeLinks;
            result = false;
        }

        return result;
    }

    /// <summary>
    /// Validates before showing the loading popup, so invalid input never opens it.
    /// </summary>
    private void PostFeedback()
    {
        if (!Validate())
        {
            return;
        }

        ShowLoading();
        
        try
        {
            Post();
        }
        catch (Exception exception)
        {
            ShowFailed(exception.Message);
        }
    }

    /// <summary>
    /// Reads the field values from the text boxes at call time and hands the response body to
    /// ShowResponce, or the exception text to ShowFailed.
    /// </summary>
    private async void Post()
    {
        if (!Validate())
        {
            return;
        }

        string? url = Settings.Default.URLFeedback;
        string code = "FORM_CODE_PLACEHOLDER";
        string mailType = (_feedbackType.ToString());
        string product = "Typing Tutor";
        string senderEmail = fromTextBox.Text;

        // An empty sender is replaced by a fixed anonymous address so the "from" field is never
        // blank.
        if (string.IsNullOrWhiteSpace(senderEmail))
        {
            senderEmail = "anonymous@dummy.com";
        }

        // Using FormUrlEncodedContent to encode the body as key-value pairs
        HttpContent content = new FormUrlEncodedContent(new[]
        {
            new KeyValuePair<string, string>("subject", subjectTextBox.Text),
            new KeyValuePair<string, string>("message", _messageHeader + messageTextBox.Text),
            new KeyValuePair<string, string>("from", senderEmail),
            new KeyValuePair<string, string>("code", code.Replace("K", "k")),
            new KeyValuePair<string, string>("mailtype", mailType),
            new KeyValuePair<string, string>("product", product)
        });

        using HttpClient http = new();

        // If the server takes longer than this, PostAsync throws and the catch below shows the
        // failure panel.
        http.Timeout = TimeSpan.FromSeconds(30);  // Set a timeout of 30 seconds

        try
        {
            using HttpResponseMessage response = await http.PostAsync(url, content);
            using HttpContent responseContent = response.Content;

            // The status code is not inspected; only the body text decides between success and
            // failure.
            string html = await responseContent.ReadAsStringAsync();
            ShowResponce(html);
        }
        catch (Exception exception)
        {
            ShowFailed(exception.Message);
        }
    }

    /// <summary>
    /// Copies the address set in InitializeProperties.
    /// </summary>
    private void CopyEmail()
    {
        Clipboard.SetText(_email, TextDataFormat.Text);
    }

    private void CopyException()
    {
        Clipboard.SetText(messageTextBox.Text, TextDataFormat.Text);   
    }

    /// <summary>
    /// Writes only when the dialog returns true; StreamWriter replaces any existing file with the
    /// message text.
    /// </summary>
    private void SaveException()
    {
        FileDialogItem fileDialog = new(FileDialogTypes.Save, "Text file|*.txt");
        bool? result = new FileDialogView(fileDialog, this).ShowDialog();
        if (result == true)
        {
            using StreamWriter writer = new(fileDialog.FileName);
            writer.Write(messageTextBox.Text);
        }
    }

    private static void OpenPrivacyStatement()
    {
        HelpView.ShowHelp("Privacy");
    }

    #endregion

    #region Event Handlers

    /// <summary>
    /// Toggles between maximized and normal; a minimized window is maximized.
    /// </summary>
    private void AdjustWindowSize()
    {
        if (WindowState == WindowState.Maximized)
        {
            WindowState = WindowState.Normal;
        }
        else
        {
            WindowState = WindowState.Maximized;            
        }
    }

    /// <summary>
    /// A left double-click toggles maximize, while a single left press starts dragging the
    /// borderless window.
    /// </summary>
    private void TitleBar_MouseDown(object sender, MouseButtonEventArgs e)
    {
        if (e.ChangedButton == MouseButton.Left)
        {
            if (e.ClickCount == 2)
            {
                AdjustWindowSize();
            }            
            else
            {
                DragMove();
            }
        }
    }

    private void MaximizeButton_Click(object sender, RoutedEventArgs e)
    {
        AdjustWindowSize();
    }

    private void MinimizeButton_Click(object sender, RoutedEventArgs e)
    {
        WindowState = WindowState.Minimized;
    }

    private void CloseButton_Click(object sender, RoutedEventArgs e)
    {
        Close();
    }

    /// <summary>
    /// Opens the button's own context menu just below it; if the button has no context menu,
    /// nothing happens.
    /// </summary>
    private void MenuButton_Click(object sender, RoutedEventArgs e)
    {
        System.Windows.Controls.ContextMenu? mnu = ContextMenuService.GetContextMenu(sender as DependencyObject);
        if (mnu == null)
        {
            return;
        }

        mnu.Placement = PlacementMode.Bottom;
        mnu.PlacementTarget = sender as UIElement;
        mnu.IsOpen = true;
    }

    /// <summary>
    /// Marks the event handled so the mouse-up isn't routed further once the menu is open.
    /// </summary>
    private void MenuButton_MouseUp(object sender, MouseButtonEventArgs e)
    {
        MenuButton_Click(sender, e);
        e.Handled = true;
    }

    /// <summary>
    /// Focuses the owner and detaches it; any exception here is swallowed so closing is never
    /// blocked.
    /// </summary>
    void Window_Closing(object? sender, CancelEventArgs e)
    {
        try
        {
            // Focus back to the owner window so it gets moved to the foreground
            if (Owner != null)
            {
                Owner.Focus();
                Owner = null;
            }                
        }
        catch 
        { 
        }
    }

    private void Window_Loaded(object sender, RoutedEventArgs e)
    {
        InitializeProperties();
    }

    private void SubmitButton_Click(object sender, RoutedEventArgs e)
    {
        PostFeedback();
    }

    private void HelpButton_Click(object sender, RoutedEventArgs e)
    {
        HelpView.ShowHelp("Feedback");
    }

    private void CopyEmailButton_Click(object sender, RoutedEventArgs e)
    {
        CopyEmail();
    }

    private void CopyErrorButton_Click(object sender, RoutedEventArgs e)
    {
        CopyException();
    }

    private void SaveErrorButton_Click(object sender, RoutedEventArgs e)
    {
        SaveException();
    }

    private void OpenPrivacy_Click(object sender, RoutedEventArgs e)
    {
        OpenPrivacyStatement();
    }

    /// <summary>
    /// Starts the animation whenever the popup opens, and the Closed handler below stops it, in
    /// addition to the calls in Start and Stop.
    /// </summary>
    private void LoadingPopup_Opened(object? sender, EventArgs e)
    {
        if (_loadingAnimation != null)
        {
            _loadingAnimation.Begin();
        }
    }

    private void LoadingPopup_Closed(object? sender, EventArgs e)
    {
        if (_loadingAnimation != null)
        {
            _loadingAnimation.Stop();
        }
    }

    #endregion
}

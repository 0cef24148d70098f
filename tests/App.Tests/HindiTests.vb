Imports System.Reflection

' Hindi typing: Form3's chooser opens Form4, whose lesson links open form6 (its default instance).
Public Class HindiTests
    Shared ReadOnly Lit As Integer = Color.FromArgb(130, 244, 107).ToArgb()

    ''' <summary>
    ''' Calls a non-public On... method by reflection, so the handlers attached to that event run as
    ''' though the user had acted, with no message loop or real input.
    ''' </summary>
    Private Shared Sub Raise(o As Object, method As String, e As EventArgs)
        o.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {e})
    End Sub

    ' Form3 -> Hindi typing -> Form4 -> the lesson link; runs the test on form6 as the link opened it.
    Private Shared Sub Run(lesson As String, test As Action(Of form6))
        Dim f3 = My.Forms.Form3
        Try
            f3.Show()
            f3.RadioButton2.Checked = True
            f3.Button1.PerformClick()
            Dim link = CType(My.Forms.Form4.Controls.Find(lesson, True)(0), LinkLabel)
            Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
            ' The test receives the default instance, which is the form the link has just opened.
            test(My.Forms.form6)
        Finally
            ' Disposing Form3 in Finally means the next My.Forms.Form3 access builds a new
            ' instance, so each test starts from a fresh chooser even when an assertion fails.
            f3.Dispose()
        End Try
    End Sub

    Private Shared Sub Keys(f As form6, s As String)
        For Each ch In s
            Raise(f.RichTextBox1, "OnKeyPress", New KeyPressEventArgs(ch))
        Next
    End Sub

    Private Shared Sub Ticks(f As form6, n As Integer)
        For x = 1 To n
            ' Each raised tick counts as one second in the results, so 30 ticks stand for 30 s.
            Raise(f.Timer1, "OnTick", EventArgs.Empty)
        Next
    End Sub

    <Fact>
    Public Sub Form4ListsLessonsAndLinkOpensForm6WithFirstKeyLit()
        Run("_1hindi_home_row_keys", Sub(f)
            Dim tabs = My.Forms.Form4.TabControl1
            ' All five controls on the first tab must name a non-empty resource string, which
            ' pairs each lesson link with its text.
            Assert.Equal(5, tabs.TabPages(0).Controls.Count)
            For Each l As Control In tabs.TabPages(0).Controls
                Assert.NotEmpty(My.Resources.ResourceManager.GetString(l.Name))
            Next
            Assert.False(tabs.Visible)
            Assert.StartsWith("dk dh", f.RichTextBox1.Text)
            Assert.Equal(0, f.RichTextBox1.SelectionStart)
            Assert.Equal(Lit, f.Button31.BackColor.ToArgb())
        End Sub)
    End Sub

    <Fact>
    Public Sub RightKeyMovesOnWrongKeyShowsCrossAltCharacterShowsHint()
        Run("_5hindi_words_and_alt_codes", Sub(f)
            ' A right key moves the caret on and lights the next key to press.
            Keys(f, "g")
            Assert.Equal(1, f.RichTextBox1.SelectionStart)
            Assert.Equal(Lit, f.Button28.BackColor.ToArgb())
            Assert.NotEqual(Lit, f.Button37.BackColor.ToArgb())
            ' A wrong key still moves the caret on, and the cross image appears on Button52.
            Keys(f, "x")
            Assert.NotNull(f.Button52.Image)
            Assert.Equal(2, f.RichTextBox1.SelectionStart)
            Keys(f, " ")
            Assert.Null(f.Button52.Image)
            Assert.Equal(Lit, f.Button58.BackColor.ToArgb())
            ' The next character can only be typed with Alt, so Label17 shows the code, and typing
            ' that character clears the hint.
            Assert.Equal("To type this character press Alt + 0216", f.Label17.Text)
            Keys(f, "Ø")
            Assert.Equal("", f.Label17.Text)
        End Sub)
    End Sub

    <Fact>
    Public Sub BackspaceToggleStopAndCloseBackToForm4()
        Run("_1hindi_home_row_keys", Sub(f)
            Keys(f, "dk")
            ' After one click the button offers "Enable backspace", so backspace is off and the
            ' caret stays at 2; a second click turns it back on.
            f.Button63.PerformClick()
            Assert.Equal("Enable backspace", f.Button63.Text)
            Keys(f, ChrW(8))
            Assert.Equal(2, f.RichTextBox1.SelectionStart)
            f.Button63.PerformClick()
            Keys(f, ChrW(8))
            Assert.Equal(1, f.RichTextBox1.SelectionStart)
            Keys(f, "k dh")
            ' Ten fits five keys standing after the backspace, over six ticks: 5/5/0.1 = 10.
            Ticks(f, 6)
            ' Button61 stops the timer and shows the result.
            f.Button61.PerformClick()
            Assert.False(f.Timer1.Enabled)
            Assert.Equal("10", f.Label3.Text)
            ' Closing the lesson disposes form6 and shows Form4's tabs again.
            f.Button60.PerformClick()
            Assert.True(f.IsDisposed)
            Assert.True(My.Forms.Form4.TabControl1.Visible)
        End Sub)
    End Sub

    ' Backspace off, 10 keys, 2 wrong, in 30 s: gross 10/5/0.5 = 4, net 8/5/0.5 = 3.2, accuracy 8/10.
    <Fact>
    Public Sub ResultComesFromKeysTypedAndTime()
        Run("_1hindi_home_row_keys", Sub(f)
            f.Button63.PerformClick()
            Keys(f, "dk dx ds x")
            Ticks(f, 30)
            f.Button61.PerformClick()
            ' The labels read minutes, seconds, gross, net and accuracy; the net 3.2 shows as "3".
            Assert.Equal({"00", "30", "4", "3", "80"}, {f.Label1.Text, f.Label8.Text, f.Label3.Text, f.Label5.Text, f.Label7.Text})
        End Sub)
    End Sub

    ' Keys before the first second leave the result alone; a mistake mended with backspace stays
    ' counted, the backspace is none; a slow typist (gross speed under 1) still gets an accuracy;
    ' the clock rolls 2:59 to 3:00.
    <Fact>
    Public Sub ResultAndClockRules()
        Run("_1hindi_home_row_keys", Sub(f)
            ' No tick has run yet, so gross speed stays "0".
            Keys(f, "dk dx" & ChrW(8) & "h")
            Assert.Equal("0", f.Label3.Text)
            Ticks(f, 150)
            f.Button61.PerformClick()
            ' Five keys stand after the backspace, with one mistake: accuracy 4/5 = 80 and gross
            ' 5/5/2.5 = 0.4, shown as "0".
            Assert.Equal({"02", "30", "0", "0", "80"}, {f.Label1.Text, f.Label8.Text, f.Label3.Text, f.Label5.Text, f.Label7.Text})
            Ticks(f, 30)
            ' Thirty more ticks make 180 s, and both fields keep two digits.
            Assert.Equal({"03", "00"}, {f.Label1.Text, f.Label8.Text})
        End Sub)
    End Sub
End Class

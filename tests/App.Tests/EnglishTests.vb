Imports System.Reflection

' WinForms runs on one thread under Mono: test classes that open forms must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' English typing: Form3's chooser opens Form1, whose lesson links open Form2 and, for the speed
' test passages, Form7 (their default instances).
Public Class EnglishTests
    Shared ReadOnly Lit As Integer = Color.FromArgb(130, 244, 107).ToArgb()
    Shared ReadOnly Unlit As Integer = Color.FromArgb(186, 208, 246).ToArgb()

    Private Shared Function Raise(o As Object, method As String, e As EventArgs) As Object
        Return o.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(o, {e})
    End Function

    ' A control or the timer of Form2 or Form7 (Friend, so not reached by late binding).
    Private Shared Function M(f As Object, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)
    End Function

    ' Form3 -> English typing -> Form1 -> the lesson link; runs the test on the form it opened.
    Private Shared Sub Run(lesson As String, test As Action(Of Object))
        Dim f3 = My.Forms.Form3
        Try
            f3.Show()
            f3.RadioButton1.Checked = True
            f3.Button1.PerformClick()
            Dim link = CType(My.Forms.Form1.Controls.Find(lesson, True)(0), LinkLabel)
            Raise(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
            Assert.False(My.Forms.Form1.TabControl1.Visible)
            test(f3.ActiveMdiChild)
        Finally
            f3.Dispose()
        End Try
    End Sub

    Private Shared Sub Keys(f As Object, s As String)
        For Each ch In s
            Raise(M(f, "RichTextBox1"), "OnKeyPress", New KeyPressEventArgs(ch))
        Next
    End Sub

    Private Shared Sub Ticks(f As Object, n As Integer)
        For x = 1 To n
            Raise(M(f, "Timer1"), "OnTick", EventArgs.Empty)
        Next
    End Sub

    Private Shared Function Mark(f As Object, n As Integer) As Color
        M(f, "RichTextBox1").Select(n, 1)
        Return M(f, "RichTextBox1").SelectionColor
    End Function

    Private Shared Function Labels(f As Object) As String()
        Return {M(f, "Label1").Text, M(f, "Label8").Text, M(f, "Label3").Text, M(f, "Label5").Text, M(f, "Label7").Text}
    End Function

    ' Types the text from position n on; the last key brings the closing message, read and shut.
    Private Shared Function Finish(f As Object, n As Integer) As String
        Dim said As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each o As Form In Application.OpenForms
                                   If o.GetType().Name = "MessageBoxForm" Then said = o.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o) : o.Close() : t.Stop() : Exit For
                               Next
                           End Sub
        t.Start()
        Keys(f, M(f, "RichTextBox1").Text.Substring(n))
        Return said
    End Function

    <Fact>
    Public Sub BeginnerAndAdvanceLessonsMarkCountTimeAndFinish()
        Run("_1the_home_row_keys", Sub(f)
            Assert.IsType(Of Form2)(f)
            Assert.StartsWith("asdf jkl;", M(f, "RichTextBox1").Text)
            Assert.Equal(Lit, M(f, "Button29").BackColor.ToArgb())
            Assert.NotNull(M(f, "PictureBox1").Image)
            Assert.False(M(f, "Timer1").Enabled)
            Keys(f, "as")
            Assert.True(M(f, "Timer1").Enabled)
            Assert.Equal(2, M(f, "RichTextBox1").SelectionStart)
            Assert.Equal({Unlit, Lit}, {M(f, "Button39").BackColor.ToArgb(), M(f, "Button31").BackColor.ToArgb()})
            Ticks(f, 30)
            Keys(f, "x")
            Assert.Equal({Color.Red, SystemColors.WindowText}, {Mark(f, 2), Mark(f, 1)})
            Assert.Equal({Unlit, Lit}, {M(f, "Button31").BackColor.ToArgb(), M(f, "Button41").BackColor.ToArgb()})
            Ticks(f, 30)
            Dim n As Integer = M(f, "RichTextBox1").Text.Length
            Assert.Contains("comleted", Finish(f, 3))
            Assert.False(M(f, "Timer1").Enabled)
            Assert.Equal({"01", "00", CStr(CInt((n - 1) / 5)), CStr(CInt((n - 2) / 5)), CStr(CInt((n - 2) / (n - 1) * 100))}, Labels(f))
        End Sub)
        Run("_3symbol_and_advance_punctuation", Sub(f)
            Keys(f, "a")
            Assert.Equal({Lit, Lit}, {M(f, "Button43").BackColor.ToArgb(), M(f, "Button13").BackColor.ToArgb()})
            ' Button43, lit with the left hand's right5 picture, is the right Shift
            Assert.True(M(f, "Button43").Left > M(f, "Button54").Left)
        End Sub)
        Run("_3learn_to_burst_a_capital_letter", Sub(f)
            ' "B" is a left-hand key: the right Shift is lit for it, and cleared once it is typed
            Keys(f, "Ann ")
            Assert.Equal({Lit, Unlit}, {M(f, "Button43").BackColor.ToArgb(), M(f, "Button54").BackColor.ToArgb()})
            Keys(f, "B")
            Assert.Equal(Unlit, M(f, "Button43").BackColor.ToArgb())
        End Sub)
    End Sub

    ' 12 keys, 2 wrong, in 60 s: gross 12/5 = 2, net 10/5 = 2, accuracy 10/12.
    <Fact>
    Public Sub SpeedTestPassageShowsSpeedAndAccuracy()
        Run("_1The_Californians_Tale", Sub(f)
            Assert.IsType(Of Form7)(f)
            Assert.StartsWith("Thirty-five years", M(f, "RichTextBox1").Text)
            Assert.Equal({Lit, Lit}, {M(f, "Button43").BackColor.ToArgb(), M(f, "Button26").BackColor.ToArgb()})
            Assert.True(M(f, "Button43").Left > M(f, "Button54").Left)
            Ticks(f, 60)
            Keys(f, "Thirty-fxxe ")
            Assert.Equal(Color.Red, Mark(f, 9))
            Assert.Equal({"01", "00", "2", "2", "83"}, Labels(f))
        End Sub)
    End Sub

    <Fact>
    Public Sub ClosingEitherFormShowsForm1TabsAgain()
        For Each lesson In {"_9begineer_wrap_up", "_5Romeo___Juliet_Act_1__Scene_1"}
            Run(lesson, Sub(f)
                M(f, "Button60").PerformClick()
                Assert.True(f.IsDisposed)
                Assert.True(My.Forms.Form1.TabControl1.Visible)
            End Sub)
        Next
    End Sub

    ' Under five keys the result stays; a backspace takes a key back but not its mistake, so more
    ' mistakes than keys give net speed and accuracy 0.
    <Fact>
    Public Sub ResultRules()
        Run("_2the_top_row_keys", Sub(f)
            Ticks(f, 60)
            Keys(f, "zzzz")
            Assert.Equal({"0", "0", "0"}, Labels(f).Skip(2))
            Keys(f, "zzzzzzzz")
            Assert.Equal({"2", "0", "0"}, Labels(f).Skip(2))
            Keys(f, New String(ChrW(8), 7))
            Assert.Equal(5, M(f, "RichTextBox1").SelectionStart)
            Assert.Equal({Color.Red, SystemColors.WindowText}, {Mark(f, 4), Mark(f, 5)})
            Assert.Equal({"1", "0", "0"}, Labels(f).Skip(2))
        End Sub)
    End Sub
End Class

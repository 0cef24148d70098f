Namespace WindowsApplication1
''' <summary>
''' The lesson itself, as form6 runs it for Hindi: Load puts the lesson named by TextBox1 into
''' RichTextBox1, each key is checked against the text, Timer1 counts seconds from the first key
''' and result shows gross speed, net speed and accuracy.
''' </summary>
Partial Public Class Form2

    Dim inc As Integer
    Dim typedChar As Char()
    Dim j As Integer
    Dim wrongcount As Integer
    Dim k As Integer
    Dim charlength As Integer

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResizeFormClass.SubResize(Me, 75.7F, 68.1F)
        Me.Refresh()
        CenterToScreen()
        CheckForIllegalCrossThreadCalls = False
        TextBox1.Visible = False
        ' TextBox1 holds the link's Name, which is the lesson's resource name.
        TextBox1.Text = CStr(My.Resources.ResourceManager.GetObject(TextBox1.Text))
        RichTextBox1.Text = TextBox1.Text
        RichTextBox1.Select(i, 1)
        RichTextBox1.SelectionBackColor = Color.Pink
        RichTextBox1.Focus()
        Label1.Text = "00"
        Call highlighter()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub clearpicture()
        PictureBox1.Image = Nothing
        PictureBox2.Image = Nothing
    End Sub

    ''' <summary>
    ''' Runs once per key, as form6 does with backspace enabled. i is the position of the next
    ''' character in the text, and j counts the keys stored in typedChar.
    ''' </summary>
    Private Sub RichTextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RichTextBox1.KeyPress
        Timer1.Start()
        Dim text1 As Char() = RichTextBox1.Text.ToCharArray
        If Asc(e.KeyChar) = 8 Then
            e.Handled = True
            RichTextBox1.Select(i, 1)
            RichTextBox1.SelectionBackColor = Color.FromArgb(227, 236, 251)
            If j = 0 Then
                MsgBox("You did not type any character")
            Else
                ReDim Preserve typedChar(typedChar.GetUpperBound(0) - 1)
                ' dehighlighter clears the key of the character before i, so it runs one place
                ' ahead to clear the key that was lit for the character being left.
                i = i + 1
                dehighlighter()
                i = i - 2
                RichTextBox1.Select(i, 1)
                RichTextBox1.SelectionBackColor = Color.White
                RichTextBox1.SelectionColor = RichTextBox1.ForeColor
                nhighliter()
                j = j - 1
            End If
        Else
            charlength = savetypedchar(e.KeyChar.ToString)
        End If

        If charlength < text1.Length Then
            If text1(i) = e.KeyChar Then
                e.Handled = True
                RichTextBox1.Select(i, 1)
                RichTextBox1.SelectionBackColor = Color.Pink
                RichTextBox1.Select(i + 1, 1)
                RichTextBox1.SelectionBackColor = Color.Pink
                i = i + 1
                dehighlighter()
                nhighliter()
            ElseIf Asc(e.KeyChar) <> 8 Then
                e.Handled = True
                wrongcount = wrongcount + 1
                RichTextBox1.Select(i, 1)
                RichTextBox1.SelectionBackColor = Color.DarkRed
                ' Mono draws no back colour in a RichTextBox, so the mistake is also shown in red.
                RichTextBox1.SelectionColor = Color.Red
                RichTextBox1.Select(i + 1, 1)
                RichTextBox1.SelectionBackColor = Color.Pink
                i = i + 1
                dehighlighter()
                nhighliter()
            End If
            result(wrongcount)
        Else
            Timer1.Stop()
            MsgBox("Congrates!! You had comleted the exercise. Go back and Practice Next Excercise.")
        End If
    End Sub

    ''' <summary>
    ''' Appends key at index j and returns the number of keys stored.
    ''' </summary>
    Private Function savetypedchar(ByVal key As String) As Integer
        ReDim Preserve typedChar(j)
        typedChar(j) = key
        j = j + 1
        Return typedChar.Length
    End Function

    ''' <summary>
    ''' Five keys count as one word, over inc/60 minutes: gross speed from all keys stored, net
    ''' speed from those less the wrong ones, accuracy as the share of keys that were right.
    ''' Below 5 keys, or before the first second, the labels keep their values.
    ''' </summary>
    Private Function result(ByVal key As String)
        Dim result1, result2, result3 As Integer
        Dim typedText As New String(typedChar)
        If typedText.Length < 5 Or inc = 0 Then
            result2 = 1
        Else
            result2 = typedText.Length / 5 / (inc / 60)
            Label3.Text = result2
            result3 = (typedText.Length - wrongcount) / 5 / (inc / 60)
            If result3 < 0 Then
                Label5.Text = 0
            Else
                Label5.Text = result3
            End If
            result1 = (typedText.Length - wrongcount) / typedText.Length * 100
            If result1 < 0 Then
                Label7.Text = 0
            Else : Label7.Text = result1
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' inc counts seconds for the speeds; Label1 shows minutes and Label8 seconds.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        inc = inc + 1
        k = k + 1
        If k < 10 Then
            Label8.Text = "0" & k
        Else
            Label8.Text = k
        End If
        If (k > 59) Then
            Label8.Text = "00"
            If Label1.Text < 9 Then
                Label1.Text = "0" & (Label1.Text + 1)
            Else
                Label1.Text = (Label1.Text + 1)
            End If
            k = 0
        End If
    End Sub

    Private Sub Button60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button60.Click
        Me.Close()
    End Sub

    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Form1.TabControl1.Show()
    End Sub
End Class
End Namespace

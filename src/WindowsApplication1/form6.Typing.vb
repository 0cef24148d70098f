' Runs a typing exercise on a form by comparing each key pressed in RichTextBox1 with the
' character at the current position of the box's own text. Correct keys move a pink marker
' forward; wrong keys paint the position dark red and put a cross image on the matching on-screen
' key button. Every key is stored in typedChar through savetypedchar, and result turns that count,
' wrongcount and the tick count inc from Timer1_Tick into the figures shown in Label3, Label5 and
' Label7. The back flag, switched by Button63, decides whether backspace steps the marker back.
' Timer1 starts on the first key and stops when the saved key count reaches the text length or
' when Button61 is pressed.
Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button52 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button53 As System.Windows.Forms.Button
    Friend WithEvents Button51 As System.Windows.Forms.Button
    Friend WithEvents Button50 As System.Windows.Forms.Button
    Friend WithEvents Button49 As System.Windows.Forms.Button
    Friend WithEvents Button55 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button48 As System.Windows.Forms.Button
    Friend WithEvents Button47 As System.Windows.Forms.Button
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button44 As System.Windows.Forms.Button
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button63 As System.Windows.Forms.Button
    Friend WithEvents Button61 As System.Windows.Forms.Button
    Friend WithEvents Button60 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button

    ''' <summary>
    ''' Number of Timer1 ticks since typing began. It is never reset here, and result uses it as the
    ''' elapsed-time divisor.
    ''' </summary>
    Dim inc As Integer
    ''' <summary>
    ''' Keys in the order they were saved. savetypedchar grows it by one and the backspace path
    ''' shrinks it by one, so its length stays equal to j.
    ''' </summary>
    Dim typedChar As Char()
    ''' <summary>
    ''' Count of saved keys and the next free index in typedChar. savetypedchar increments it and
    ''' the backspace path decrements it only when it is above zero.
    ''' </summary>
    Dim j As Integer
    ''' <summary>
    ''' Running count of mismatched keys, read by result for the net and accuracy figures. A
    ''' backspace is added and then subtracted again in the mismatch branch, so it leaves this count
    ''' unchanged.
    ''' </summary>
    Dim wrongcount As Integer
    ''' <summary>
    ''' Seconds digit pair shown in Label8. Timer1_Tick resets it to l once it passes 59.
    ''' </summary>
    Dim k As Integer
    Dim l As Integer
    Dim blink2 As Boolean
    ''' <summary>
    ''' Holds whether showcontrol has hidden the side controls (True) or shown them (False).
    ''' </summary>
    Dim c As Boolean
    ''' <summary>
    ''' When True, backspace removes the last saved key and moves the marker back. When False,
    ''' backspace is neither saved nor handled in the first block.
    ''' </summary>
    Dim back As Boolean
    ''' <summary>
    ''' Last value returned by savetypedchar. It is only updated for non-backspace keys and for
    ''' nothing else, so a backspace with back off reuses the previous count in the completion test.
    ''' </summary>
    Dim charlength As Integer
    Private Sub RichTextBox1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles RichTextBox1.KeyPress

        ' Called on every key, but Start on an already running Windows Forms timer has no further
        ' effect, so timing begins at the first key press.
        Timer1.Start()
        Dim text1 As Char()
        ' Snapshot of the target text. Its characters are indexed by i to decide whether the key
        ' matched.
        text1 = RichTextBox1.Text.ToCharArray


        If back = True Then
            ' Character code 8 is backspace.
            If Asc(e.KeyChar) = 8 Then
                ' Marking the key handled stops the RichTextBox from deleting text itself, so only
                ' the coloring below changes.
                e.Handled = True
                RichTextBox1.Select(i - 0, 1)
                RichTextBox1.SelectionBackColor = (Color.FromArgb(227, 236, 251))
                ' With nothing typed there is nothing to undo. typedChar is also not shrunk then,
                ' because at j = 0 it may still be unallocated.
                If j = 0 Then
                    MsgBox("You did not type any character")
                Else
                    ' The array is shrunk before j is decremented on the following lines, keeping
                    ' typedChar.Length equal to j. For example, with 4 keys saved, j drops to 3
                    ' and the array keeps 3 elements.
                    ReDim Preserve typedChar(typedChar.GetUpperBound(0) - 1)
                    i = i - 1
                    RichTextBox1.Select(i + 0, 1)
                    RichTextBox1.SelectionBackColor = Color.White
                    ehighlighter()
                    nhighliter()
                    j = j - 1
                End If

            Else
                ' Any non-backspace key is saved and the returned total is kept for the completion
                ' test below.
                charlength = savetypedchar(e.KeyChar.ToString)
            End If

        Else

            ' With back off, backspace is not saved, so charlength keeps its earlier value.
            If Asc(e.KeyChar) = 8 Then

            Else
                charlength = savetypedchar(e.KeyChar.ToString)
            End If
        End If



        ' Keeps comparing until the saved key count reaches the text length. For a 10-character
        ' text, the tenth key makes savetypedchar return 10, so that key takes the completion
        ' branch instead of being compared.
        If charlength < text1.Length Then



            ' i is the marker position, and the key must equal the text character there to count
            ' as correct. A backspace only lands here if the text itself holds that code at i.
            If text1(i) = e.KeyChar Then
                e.Handled = True
                blink2 = False
                ' A correct key clears every cross left by earlier mistakes. Crosses from wrong
                ' keys pile up until this point.
                removecross()
                If back = True Then

                    If Asc(e.KeyChar) = 8 Then
                        e.Handled = True
                        RichTextBox1.Select(i + 0, 1)
                        RichTextBox1.SelectionBackColor = (Color.White)
                        dehighlighter()
                    Else
                        e.Handled = True
                        RichTextBox1.Select(i + 0, 1)
                        RichTextBox1.SelectionBackColor = (Color.Pink)
                    End If
                End If
                ' The next character is colored pink and i is advanced, so the pink cell is always
                ' where the next key will be compared.
                RichTextBox1.Select(i + 1, 1)
                RichTextBox1.SelectionBackColor = (Color.Pink)
                i = i + 1

                dehighlighter()
                nhighliter()
                ' Statistics are refreshed after every compared key, not only at the end.
                result(wrongcount)
            Else
                ' Wrong key: the button for that key gets a cross and the error count rises by one
                ' before backspace is told apart below.
                showcross(e.KeyChar.ToString)
                wrongcount = wrongcount + 1
                If back = True Then

                    ' Backspace almost always reaches this branch, because code 8 rarely matches
                    ' the text. Subtracting here undoes the increment above, so wrongcount ends
                    ' where it started.
                    If Asc(e.KeyChar) = 8 Then
                        wrongcount = wrongcount - 1
                    Else
                        ' The missed character is painted dark red and the marker still moves
                        ' forward, so a mistake is not retyped in place.
                        RichTextBox1.Select(i + 0, 1)
                        RichTextBox1.SelectionBackColor = (Color.DarkRed)

                        RichTextBox1.Select(i + 1, 1)
                        RichTextBox1.SelectionBackColor = (Color.Pink)
                        i = i + 1
                        showcross(e.KeyChar.ToString)
                        dehighlighter()
                        nhighliter()
                    End If

                ElseIf back = False Then

                    If Asc(e.KeyChar) = 8 Then
                        wrongcount = wrongcount - 1
                    Else


                        RichTextBox1.Select(i + 0, 1)
                        RichTextBox1.SelectionBackColor = (Color.DarkRed)
                        RichTextBox1.Select(i + 1, 1)
                        RichTextBox1.SelectionBackColor = (Color.Pink)
                        i = i + 1
                        showcross(e.KeyChar.ToString)
                        dehighlighter()
                        nhighliter()
                    End If
                End If
                ' Runs for both real mistakes and cancelled backspaces, so the displayed figures
                ' are recomputed on every mismatch.
                result(wrongcount)

            End If
        Else

            ' Reached once the saved key count is no longer below the text length. The timer stops
            ' here, so inc stops growing and the final figures are frozen.
            blink2 = False
            Timer1.Stop()
            MsgBox("Congrates!! You had comleted the exercise. Go back and Practice Next Excercise.")
        End If

    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged
    End Sub

    ''' <summary>
    ''' Appends one key to typedChar and returns the new total. ReDim Preserve grows the array to j
    ''' + 1 elements, which also allocates it on the first call.
    ''' </summary>
    Private Function savetypedchar(ByVal key As String) As Integer

        ReDim Preserve typedChar(j)
        ' key is a one-character string converted to a Char for storage.
        typedChar(j) = key
        j = j + 1
        ' Equals j after the increment, so the caller receives the number of keys saved so far,
        ' for example 1 after the first key.
        Return typedChar.Length

    End Function

    ''' <summary>
    ''' Computes three figures from the saved key count, wrongcount and inc, and writes them to
    ''' Label3, Label5 and Label7. The parameter is not read, and the return value is always 0.
    ''' </summary>
    Private Function result(ByVal key As String)
        Dim result1 As Integer
        Dim result2, result3 As Integer
        Dim typedText As New String(typedChar)

        ' Fewer than five keys, or no tick yet, skips all figures. This keeps inc / 60 from being
        ' a zero divisor, and the labels keep their previous text.
        If typedText.Length < 5 Or inc = 0 Then
            result2 = 1
        Else
            ' Counts every five saved keys as one unit per sixty ticks. With 50 keys and inc =
            ' 120, the result is 50 / 5 / 2 = 5. Assigning to Integer rounds the Double.
            result2 = typedText.Length / 5 / (inc / 60)
            Label3.Text = result2
            ' Same formula with mistakes subtracted first. With 10 mistakes in that example, (50 -
            ' 10) / 5 / 2 = 4. It can go negative when wrongcount exceeds the key count, which the
            ' next test shows as 0.
            result3 = (typedText.Length - wrongcount) / 5 / (inc / 60)

            If result3 < 0 Then
                Label5.Text = 0
            Else
                Label5.Text = result3
            End If
            ' Share of saved keys that were not mistakes, as a percentage. 50 keys with 10
            ' mistakes gives 40 / 50 * 100 = 80.
            result1 = (typedText.Length - wrongcount) / typedText.Length * 100
            If result1 < 0 Then
                Label7.Text = 0
            Else : Label7.Text = result1
            End If


        End If

        Return 0
    End Function

    ''' <summary>
    ''' Puts the cross image on the on-screen button matching the first character of key, using its
    ''' character code. Several codes share one button; for example, 32 + 65 and 32 + 33 both mark
    ''' Button29. A code with no case changes nothing. Marks are never cleared here; removecross
    ''' clears every button this method can set.
    ''' </summary>
    Private Sub showcross(ByVal key As String)
        Select Case Asc(key)
            Case 32 + 91
                Button19.Image = My.Resources.cross
            Case 32 + 59
                Button19.Image = My.Resources.cross
            Case 32 + 93
                Button18.Image = My.Resources.cross
            Case 32 + 61
                Button18.Image = My.Resources.cross
            Case 32 + 92
                Button17.Image = My.Resources.cross
            Case 32 + 60
                Button17.Image = My.Resources.cross
            Case 32 + 16
                Button9.Image = My.Resources.cross
            Case 32 + 17
                Button14.Image = My.Resources.cross
            Case 32 + 18
                Button13.Image = My.Resources.cross
            Case 32 + 19
                Button12.Image = My.Resources.cross
            Case 32 + 20
                Button11.Image = My.Resources.cross
            Case 32 + 21
                Button10.Image = My.Resources.cross
            Case 32 + 22
                Button2.Image = My.Resources.cross
            Case 32 + 23
                Button7.Image = My.Resources.cross
            Case 32 + 24
                Button4.Image = My.Resources.cross
            Case 32 + 25
                Button3.Image = My.Resources.cross
            Case 32 + 64
                Button1.Image = My.Resources.cross
            Case 32 + 94
                Button1.Image = My.Resources.cross
            Case 32 + 1
                Button14.Image = My.Resources.cross
            Case 32 + 32
                Button13.Image = My.Resources.cross
            Case 32 + 3
                Button12.Image = My.Resources.cross
            Case 32 + 4
                Button11.Image = My.Resources.cross
            Case 32 + 5
                Button10.Image = My.Resources.cross
            Case 32 + 62
                Button2.Image = My.Resources.cross
            Case 32 + 6
                Button7.Image = My.Resources.cross
            Case 32 + 10
                Button4.Image = My.Resources.cross
            Case 32 + 8
                Button3.Image = My.Resources.cross
            Case 32 + 9
                Button9.Image = My.Resources.cross
            Case 32 + 63
                Button6.Image = My.Resources.cross
            Case 32 + 11
                Button5.Image = My.Resources.cross
            Case 32 + 29
                Button5.Image = My.Resources.cross




            Case 32 + 65
                Button29.Image = My.Resources.cross
            Case 32 + 66
                Button49.Image = My.Resources.cross
            Case 32 + 67
                Button51.Image = My.Resources.cross
            Case 32 + 68
                Button31.Image = My.Resources.cross
            Case 32 + 69
                Button28.Image = My.Resources.cross
            Case 32 + 70
                Button41.Image = My.Resources.cross
            Case 32 + 71
                Button37.Image = My.Resources.cross
            Case 32 + 72
                Button34.Image = My.Resources.cross
            Case 32 + 73
                Button20.Image = My.Resources.cross
            Case 32 + 74
                Button30.Image = My.Resources.cross
            Case 32 + 75
                Button40.Image = My.Resources.cross
            Case 32 + 76
                Button33.Image = My.Resources.cross
            Case 32 + 77
                Button47.Image = My.Resources.cross
            Case 32 + 78
                Button48.Image = My.Resources.cross
            Case 32 + 79
                Button22.Image = My.Resources.cross
            Case 32 + 80
                Button21.Image = My.Resources.cross
            Case 32 + 81
                Button16.Image = My.Resources.cross
            Case 32 + 82
                Button27.Image = My.Resources.cross
            Case 32 + 83
                Button39.Image = My.Resources.cross
            Case 32 + 84
                Button26.Image = My.Resources.cross
            Case 32 + 85
                Button23.Image = My.Resources.cross
            Case 32 + 86
                Button50.Image = My.Resources.cross
            Case 32 + 87
                Button24.Image = My.Resources.cross
            Case 32 + 88
                Button52.Image = My.Resources.cross
            Case 32 + 89
                Button25.Image = My.Resources.cross
            Case 32 + 90
                Button53.Image = My.Resources.cross
            Case 32
                Button55.Image = My.Resources.cross

            Case 32 + 33
                Button29.Image = My.Resources.cross
            Case 32 + 34
                Button49.Image = My.Resources.cross
            Case 32 + 35
                Button51.Image = My.Resources.cross
            Case 32 + 36
                Button31.Image = My.Resources.cross
            Case 32 + 37
                Button28.Image = My.Resources.cross
            Case 32 + 38
                Button41.Image = My.Resources.cross
            Case 32 + 39
                Button37.Image = My.Resources.cross
            Case 32 + 40
                Button34.Image = My.Resources.cross
            Case 32 + 41
                Button20.Image = My.Resources.cross
            Case 32 + 42
                Button30.Image = My.Resources.cross
            Case 32 + 43
                Button40.Image = My.Resources.cross
            Case 32 + 44
                Button33.Image = My.Resources.cross
            Case 32 + 45
                Button47.Image = My.Resources.cross
            Case 32 + 46
                Button48.Image = My.Resources.cross
            Case 32 + 47
                Button22.Image = My.Resources.cross
            Case 32 + 48
                Button21.Image = My.Resources.cross
            Case 32 + 49
                Button16.Image = My.Resources.cross
            Case 32 + 50
                Button27.Image = My.Resources.cross
            Case 32 + 51
                Button39.Image = My.Resources.cross
            Case 32 + 52
                Button26.Image = My.Resources.cross
            Case 32 + 53
                Button23.Image = My.Resources.cross
            Case 32 + 54
                Button50.Image = My.Resources.cross
            Case 32 + 55
                Button24.Image = My.Resources.cross
            Case 32 + 56
                Button52.Image = My.Resources.cross
            Case 32 + 57
                Button25.Image = My.Resources.cross
            Case 32 + 58
                Button53.Image = My.Resources.cross


            Case 32 + 31
                Button44.Image = My.Resources.cross
            Case 32 + 30
                Button45.Image = My.Resources.cross
            Case 32 + 28
                Button46.Image = My.Resources.cross
            Case 32 + 15
                Button44.Image = My.Resources.cross
            Case 32 + 14
                Button45.Image = My.Resources.cross
            Case 32 + 12
                Button46.Image = My.Resources.cross
            Case 32 + 7
                Button35.Image = My.Resources.cross
            Case 32 + 2
                Button35.Image = My.Resources.cross
            Case 32 + 26
                Button32.Image = My.Resources.cross
            Case 32 + 27
                Button32.Image = My.Resources.cross
            Case 32 + 13
                Button6.Image = My.Resources.cross
        End Select

    End Sub

    ''' <summary>
    ''' Clears the cross image from every button that showcross can mark. A few buttons are cleared
    ''' twice, which has no further effect.
    ''' </summary>
    Private Sub removecross()


        Button19.Image = Nothing
        Button18.Image = Nothing
        Button17.Image = Nothing
        Button14.Image = Nothing
        Button13.Image = Nothing
        Button12.Image = Nothing
        Button11.Image = Nothing
        Button10.Image = Nothing
        Button2.Image = Nothing
        Button7.Image = Nothing
        Button4.Image = Nothing
        Button3.Image = Nothing
        Button1.Image = Nothing
        Button9.Image = Nothing
        Button6.Image = Nothing
        Button5.Image = Nothing

        Button29.Image = Nothing
        Button49.Image = Nothing
        Button51.Image = Nothing
        Button31.Image = Nothing
        Button28.Image = Nothing
        Button41.Image = Nothing
        Button37.Image = Nothing
        Button34.Image = Nothing
        Button20.Image = Nothing
        Button30.Image = Nothing
        Button40.Image = Nothing
        Button33.Image = Nothing
        Button47.Image = Nothing
        Button48.Image = Nothing
        Button22.Image = Nothing
        Button21.Image = Nothing
        Button16.Image = Nothing
        Button27.Image = Nothing
        Button39.Image = Nothing
        Button26.Image = Nothing
        Button23.Image = Nothing
        Button50.Image = Nothing
        Button24.Image = Nothing
        Button52.Image = Nothing
        Button25.Image = Nothing
        Button53.Image = Nothing
        Button55.Image = Nothing

        Button29.Image = Nothing
        Button49.Image = Nothing
        Button51.Image = Nothing

        Button44.Image = Nothing
        Button45.Image = Nothing
        Button46.Image = Nothing

        Button32.Image = Nothing
        Button35.Image = Nothing
        Exit Sub


    End Sub

    ''' <summary>
    ''' inc counts every tick for result. k and Label1 form the clock text: Label8 shows k padded to
    ''' two digits, and Label1 is advanced each time k passes 59.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        inc = inc + 1
        k = k + 1
        ' Pads single digits, so k = 7 shows as "07".
        If k < 10 Then
            Label8.Text = "0" & k
        Else
            Label8.Text = k

        End If
        ' When k reaches 60, the "60" just written is replaced by "00" in the same tick, so it is
        ' never shown.
        If (k > 59) Then
            Label8.Text = "00"

            ' Label1.Text is converted to a number for the comparison and the addition. For
            ' example, "03" becomes "04".
            If Label1.Text < 10 Then
                Label1.Text = "0" & (Label1.Text + 1)
                ' k restarts from the value of l, and the next tick adds one to it.
                k = l
            Else
                Label1.Text = (Label1.Text + 1)
                k = l

            End If

        End If


    End Sub


    Private Sub Button59_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button60.Click
        ' Closing the form also triggers form6_FormClosing below.
        Me.Close()
    End Sub

    Private Sub Button61_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button61.Click
        ' Stops timing so inc no longer grows, then refreshes the figures with the current counts.
        Timer1.Stop()
        result(wrongcount)
    End Sub

    Private Sub form6_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Shows the tab control on the default Form4 instance again when this form closes by any
        ' route.
        Form4.TabControl1.Show()
    End Sub

    Private Sub Button59_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button59.Click
        showcontrol()
    End Sub

    ''' <summary>
    ''' Switches the side panel, the Button60 and Button61 buttons, and both picture boxes between
    ''' hidden and shown, using c to remember the current state. Focus goes back to the text box so
    ''' typing can continue. Returns the new value of c, which the caller ignores.
    ''' </summary>
    Private Function showcontrol()
        If c = False Then
            Panel1.Hide()
            Button60.Hide()
            Button61.Hide()

            PictureBox2.Hide()
            PictureBox1.Hide()
            RichTextBox1.Focus()
            c = True
        ElseIf c = True Then
            Panel1.Show()
            Button60.Show()
            Button61.Show()

            PictureBox2.Show()
            PictureBox1.Show()
            RichTextBox1.Focus()
            c = False
        End If
        Return c
    End Function

    Private Sub Button63_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button63.Click
        enable()
    End Sub

    ''' <summary>
    ''' Switches the back flag and updates Button63's caption to name the action the next click will
    ''' perform. Focus is returned to the text box first so key presses keep going to it.
    ''' </summary>
    Private Sub enable()
        RichTextBox1.Focus()
        If back = True Then
            back = False
            Button63.Text = "Enable backspace"
        ElseIf back = False Then
            back = True
            Button63.Text = "Disable backspace"
        End If
    End Sub

End Class
End Namespace

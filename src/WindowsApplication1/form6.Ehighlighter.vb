' Highlights, on an on-screen keyboard built from form buttons, the key that produces the
' character just after position i in RichTextBox1. The function reads that one character, turns it
' into a character code with Asc, and a single Select Case maps the code to the button or buttons
' to color. Printable ASCII characters restyle their key button with a bold Kruti Dev 011 face, a
' caption showing both glyphs of the key, and a light blue back color, and clear the shared flag
' blink2; many shifted symbols and every capital also color a second button, either Button43 or
' Button54. A listed set of codes above 127 instead blank Label17 and color Button58. The caller
' must set i so that i + 1 falls inside the text; the function returns 0 whenever it does not
' throw.
Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared without an As clause, so the return type is Object and the only value returned is a
    ''' boxed 0; the useful effect is the styling it applies to the form's controls. It reads i and
    ''' RichTextBox1 but never changes them, so calling it twice with the same state repeats the
    ''' same styling. It only ever sets highlight colors, fonts and captions and never restores a
    ''' button's earlier color, so each call adds to whatever highlighting earlier calls left on the
    ''' form.
    ''' </summary>
    Private Function ehighlighter()
        Dim letters() As Char
        Dim letter As Char
        ' ToCharArray copies the whole text on every call, so the cost grows with the length of
        ' the text even though only one character is read from the copy.
        letters = RichTextBox1.Text.ToCharArray
        ' The character read is one past i, where i is a form-level value not declared in this
        ' method. If i + 1 is negative or not below the text length, as happens whenever the box
        ' is empty, indexing throws IndexOutOfRangeException and nothing is highlighted. For
        ' example, with the text cat and i = 0 the character read is a, and with i = 2 the call
        ' throws.
        letter = letters(i + 1)
        ' Asc returns the character's code in the current ANSI code page rather than its Unicode
        ' value. For plain ASCII the two agree, so a gives 97 and A gives 65; for characters past
        ' 127 the code depends on the system code page, and every numeric Case label below is
        ' compared against this value.
        Dim ua As Integer = Asc(letter)


        ' Each Case lists exactly one code, no code appears twice, and there is no Case Else. Any
        ' code not listed, such as a tab, a line break or an unlisted code above 127, therefore
        ' falls through the whole block and leaves every control and blink2 unchanged. Because
        ' each code has a single branch, reordering the cases does not change the result.
        Select Case ua
            ' Codes 123 and 91 both style Button19 with the same caption, so the two characters of
            ' one physical key light the same button; only this branch also colors Button54 as a
            ' second key.
            Case 123
                ' Every printable-character branch clears blink2 first, a field shared with other
                ' code on the form; the space branch and the branches for codes above 127 leave
                ' blink2 as it was.
                blink2 = False
                ' Color.FromArgb with three arguments gives an opaque color of red 186, green 208
                ' and blue 246. The same triple appears in every branch, so changing the highlight
                ' shade means editing each occurrence.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                ' A new 13-point bold Font object is built on every match. If the Kruti Dev 011
                ' family is not installed, the Font constructor falls back to a default family
                ' instead of throwing, so the caption still shows in a different face.
                Button19.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' The caption shows the shifted glyph first and the unshifted glyph second; it
                ' replaces whatever text the button held, whichever of the key's two codes
                ' matched.
                Button19.Text = " {   ["
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 91 styles the same Button19 as code 123 but leaves Button54 alone, so only the
            ' shifted form colors a second button.
            Case 91
                blink2 = False
                Button19.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button19.Text = " {   ["
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            ' Codes 125 and 93 pair on Button18 the same way 123 and 91 pair on Button19: only 125
            ' also colors Button54.
            Case 125
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button18.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button18.Text = "  }     ]"
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            Case 93
                blink2 = False
                Button18.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button18.Text = "  }     ]"
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            ' Codes 124 and 92 pair on Button17; only 124 also colors Button54.
            Case 124
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button17.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' Backslash has no escape meaning in a VB string literal, so this caption ends in
                ' a single backslash character.
                Button17.Text = " |   \"
                Button17.BackColor = Color.FromArgb(186, 208, 246)
            Case 92
                blink2 = False
                Button17.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button17.Text = " |   \"
                Button17.BackColor = Color.FromArgb(186, 208, 246)

            ' Digits 48 through 57 each style one key button and color no second button. Their
            ' shifted symbols further down reuse these same buttons and captions. For example, 5
            ' gives 53 and styles Button10 with a caption showing % and 5.
            Case 48
                blink2 = False
                Button9.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button9.Text = "  )   0"
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 49 and code 33 further down both style Button14 with the same caption; only 33
            ' adds a second button.
            Case 49
                blink2 = False
                Button14.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button14.Text = "   !     1"
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            Case 50
                blink2 = False
                Button13.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button13.Text = "  @    2"
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            Case 51
                blink2 = False
                Button12.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button12.Text = "  #    3"
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            Case 52
                blink2 = False
                Button11.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button11.Text = "  $    4"
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            Case 53
                blink2 = False
                Button10.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button10.Text = "  %     5"
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            Case 54
                blink2 = False
                Button2.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button2.Text = "  ^     6"
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            Case 55
                blink2 = False
                Button7.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' In a WinForms button caption an ampersand marks a mnemonic while UseMnemonic is
                ' on, which is the default, so the doubled ampersand here displays as a single
                ' one.
                Button7.Text = " &&   7"
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            Case 56
                blink2 = False
                Button4.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button4.Text = " *   8"
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            Case 57
                blink2 = False
                Button3.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button3.Text = " (   9"
                Button3.BackColor = Color.FromArgb(186, 208, 246)


            ' Codes 96 and 126 share Button1 and its caption; only 126 also colors Button43.
            Case 96
                blink2 = False
                Button1.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button1.Text = "   ~      ` "
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            Case 126
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button1.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button1.Text = "   ~      ` "
                Button1.BackColor = Color.FromArgb(186, 208, 246)

            ' The shifted digit-row symbols 33, 64, 35, 36 and 37 color Button43 as the second
            ' button, while 94, 38, 42, 40, 41, 95 and 43 below color Button54. Each one also
            ' styles the same key button as its unshifted character. For example, @ gives 64, so
            ' Button43 and Button13 are both colored.
            Case 33
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button14.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button14.Text = "   !     1"
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            Case 64
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button13.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button13.Text = "  @    2"
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            Case 35
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button12.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' This caption, and the one for code 36 below, has one more space between the
                ' glyphs than the caption written for codes 51 and 52, so the text on Button12 and
                ' Button11 shifts slightly depending on which code matched last.
                Button12.Text = "  #     3"
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            Case 36
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button11.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button11.Text = "  $     4"
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            Case 37
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button10.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button10.Text = "  %     5"
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            ' From here through code 43, the shifted symbols color Button54 rather than Button43
            ' as their second button.
            Case 94
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button2.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button2.Text = "  ^     6"
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            Case 38
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button7.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button7.Text = " &&   7"
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            Case 42
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button4.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button4.Text = " *   8"
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            Case 40
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button3.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button3.Text = " (   9"
                Button3.BackColor = Color.FromArgb(186, 208, 246)
            Case 41
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button9.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button9.Text = "  )   0"
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 95 styles Button6 together with Button54; code 45 further down styles the same
            ' button alone.
            Case 95
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button6.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button6.Text = " _   -"
                Button6.BackColor = Color.FromArgb(186, 208, 246)
            Case 43
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button5.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button5.Text = "  +   ="
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 61 styles Button5 with the same caption as code 43 above but colors no second
            ' button.
            Case 61
                blink2 = False
                Button5.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button5.Text = "  +   ="
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' Lowercase letters 97 through 122 each style only their own key button; the capitals
            ' 65 through 90 below reuse the same button and caption and add a second button. For
            ' example, q gives 113 and styles Button16 alone.
            Case 97
                blink2 = False
                Button29.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button29.Text = " A    a"
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            Case 98
                blink2 = False
                Button49.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button49.Text = "  B    b"
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            Case 99
                blink2 = False
                Button51.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button51.Text = "  C     c"
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 100
                blink2 = False
                Button31.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button31.Text = " D   d"
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            Case 101
                blink2 = False
                Button28.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button28.Text = "  E     e"
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 102
                blink2 = False
                Button41.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button41.Text = "  F     f"
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 103
                blink2 = False
                Button37.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button37.Text = " G   g"
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            Case 104
                blink2 = False
                Button34.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button34.Text = "  H     h"
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            Case 105
                blink2 = False
                Button20.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button20.Text = " I   i"
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 106
                blink2 = False
                Button30.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button30.Text = "  J     j"
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 107
                blink2 = False
                Button40.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button40.Text = "  K     k"
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 108
                blink2 = False
                Button33.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button33.Text = "  L     l"
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            Case 109
                blink2 = False
                Button47.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button47.Text = "  M    m"
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 110
                blink2 = False
                Button48.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button48.Text = "  N    n"
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 111
                blink2 = False
                Button22.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button22.Text = "  O     o"
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 112
                blink2 = False
                Button21.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button21.Text = "  P     p"
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            Case 113
                blink2 = False
                Button16.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button16.Text = "  Q     q"
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 114
                blink2 = False
                Button27.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button27.Text = "  R     r"
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 115
                blink2 = False
                Button39.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button39.Text = "   S      s"
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 116
                blink2 = False
                Button26.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button26.Text = " T   t"
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 117
                blink2 = False
                Button23.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button23.Text = " U   u"
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 118
                blink2 = False
                Button50.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button50.Text = "  V    v"
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            Case 119
                blink2 = False
                Button24.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button24.Text = " W w"
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 120
                blink2 = False
                Button52.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button52.Text = " X   x"
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 121
                blink2 = False
                Button25.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button25.Text = " Y   y"
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            Case 122
                blink2 = False
                Button53.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button53.Text = " Z    z"
                Button53.BackColor = Color.FromArgb(186, 208, 246)
            ' Space only colors Button55: it neither clears blink2 nor changes Button55's font or
            ' caption, unlike every other ASCII branch.
            Case 32
                Button55.BackColor = Color.FromArgb(186, 208, 246)
            ' Uppercase letters: A to G, Q, R, S, T, V, W, X and Z light Button43 as the
            ' Shift button. H to P, U and Y light Button54. Each letter also lights the same
            ' key button as its lowercase case above.
            Case 65
                ' For example, A gives 65, so Button43 and Button29 are colored, while a gives 97
                ' and colors Button29 alone; both leave Button29 with the same font and caption.
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button29.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button29.Text = " A    a"
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            Case 66
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button49.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button49.Text = "  B    b"
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            Case 67
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button51.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button51.Text = "  C     c"
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 68
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button31.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button31.Text = " D   d"
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            Case 69
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button28.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button28.Text = "  E     e"
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 70
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button41.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button41.Text = "  F     f"
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 71
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button37.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button37.Text = " G   g"
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            ' From H onward through P the second button is Button54 rather than Button43, so the
            ' pair of buttons lit depends on the letter and not only on its case.
            Case 72
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button34.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button34.Text = "  H     h"
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            Case 73
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button20.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button20.Text = " I   i"
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 74
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button30.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button30.Text = "  J     j"
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 75
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button40.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button40.Text = "  K     k"
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 76
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button33.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button33.Text = "  L     l"
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            Case 77
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button47.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button47.Text = "  M    m"
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 78
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button48.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button48.Text = "  N    n"
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 79
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button22.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button22.Text = "  O     o"
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 80
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button21.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button21.Text = "  P     p"
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            ' Q through T return to Button43 as the second button; U and Y below use Button54
            ' again.
            Case 81
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button16.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button16.Text = "  Q     q"
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 82
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button27.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button27.Text = "  R     r"
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 83
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button39.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button39.Text = "   S      s"
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 84
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button26.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button26.Text = " T   t"
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 85
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button23.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button23.Text = " U   u"
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 86
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button50.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button50.Text = "  V    v"
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            Case 87
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button24.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button24.Text = " W w"
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 88
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button52.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button52.Text = " X   x"
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 89
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button25.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button25.Text = " Y   y"
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            Case 90
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button53.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button53.Text = " Z    z"
                Button53.BackColor = Color.FromArgb(186, 208, 246)

            ' Codes 63, 62 and 60 color Button54 along with their key buttons Button44, Button45
            ' and Button46; the unshifted codes 47, 46 and 44 below style the same three buttons
            ' without a second button.
            Case 63
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button44.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button44.Text = "  ?     /"
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            Case 62
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button45.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button45.Text = "  >    ."
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            Case 60
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button46.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button46.Text = "  <    ,"
                Button46.BackColor = Color.FromArgb(186, 208, 246)

            ' Code 47 styles Button44 alone; together with 46 and 44 below, these are the
            ' unshifted halves of the keys handled just above.
            Case 47
                blink2 = False
                Button44.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button44.Text = "  ?     /"
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            Case 46
                blink2 = False
                Button45.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button45.Text = "  >    ."
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            Case 44
                blink2 = False
                Button46.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button46.Text = "  <    ,"
                Button46.BackColor = Color.FromArgb(186, 208, 246)


            ' Code 39 styles Button35 alone; code 34 below styles the same button with the same
            ' caption and also colors Button54.
            Case 39
                blink2 = False
                Button35.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' Inside a VB string literal a doubled quote stands for one quote character, so
                ' the caption is two spaces, a double quote, five spaces and an apostrophe.
                Button35.Text = "  """ + "     " + "'"
                Button35.BackColor = Color.FromArgb(186, 208, 246)

            Case 34
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button35.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button35.Text = "  """ + "     " + "'"
                Button35.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 58 colors Button54 and styles Button32; code 59 below styles Button32 alone
            ' with the same caption.
            Case 58
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button32.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button32.Text = "  :    ;"
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            Case 59
                blink2 = False
                Button32.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button32.Text = "  :    ;"
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            ' Code 45 styles Button6 alone, while code 95 above styles the same button and also
            ' colors Button54.
            Case 45
                blink2 = False
                Button6.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button6.Text = " _   -"
                Button6.BackColor = Color.FromArgb(186, 208, 246)


            ' Codes above 127 take a different path: they blank Label17 and color Button58, set no
            ' font or caption, and leave blink2 untouched. Every one of these branches runs the
            ' same two statements. Because Asc maps characters through the system code page, which
            ' characters arrive at these codes depends on that code page.
            Case 170
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 161
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 163
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 165
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 171
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 182
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 184
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 188
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 189
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 197
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 204
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 205
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 206
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 216
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 217
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 221
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 224
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 225
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 226
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 227
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 228
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 233
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 243
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' Codes 183, 207, 212, 214 and 222 sit after the ascending run but act exactly like
            ' it; their position does not matter because only the single matching case runs.
            Case 183
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 207
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 212
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 214
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 222
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)

            ' Codes 131 through 140 form one contiguous run handled the same way as the other
            ' codes above 127; Asc returns a value in this range only for characters the current
            ' code page places there.
            Case 131
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 132
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 133
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 134
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 135
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 136
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 137
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 138
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 139
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 140
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
        End Select
        ' The constant 0 is returned on every path that does not throw, whether or not any case
        ' matched, so the return value says nothing about what was highlighted.
        Return 0
    End Function

End Class
End Namespace

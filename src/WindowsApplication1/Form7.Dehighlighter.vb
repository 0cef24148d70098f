' Colors on-screen buttons to match one character of RichTextBox1's text. dehighlighter first
' calls clearpicture, then takes the character at 1-based position i, turns its character code
' into a case number by subtracting 32, and sets the BackColor of one or two Button fields to the
' same light blue. Apart from the text, the form-level field i is the only input, so a caller must
' set i before calling. Characters share buttons, and a second button, Button43 or Button54, lit
' alongside a shared one is what tells pairs such as 'a' and 'A' apart.
Namespace WindowsApplication1
Partial Public Class Form7
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The buttons are declared WithEvents, so handlers in the partial class can bind to their
    ''' events with Handles; dehighlighter only writes their BackColor. Neither the declaration
    ''' order nor the numbering says which character lights which button; the Select Case below is
    ''' the only mapping.
    ''' </summary>
    Friend WithEvents Button54 As System.Windows.Forms.Button
    Friend WithEvents Button53 As System.Windows.Forms.Button
    Friend WithEvents Button52 As System.Windows.Forms.Button
    Friend WithEvents Button51 As System.Windows.Forms.Button
    Friend WithEvents Button50 As System.Windows.Forms.Button
    Friend WithEvents Button49 As System.Windows.Forms.Button
    Friend WithEvents Button55 As System.Windows.Forms.Button
    Friend WithEvents Button48 As System.Windows.Forms.Button
    Friend WithEvents Button47 As System.Windows.Forms.Button
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button43 As System.Windows.Forms.Button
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
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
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
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    ''' <summary>
    ''' Supplies the text dehighlighter reads. The text is copied to a fresh Char array on every
    ''' call, so edits made between calls are always seen.
    ''' </summary>
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' dehighlighter reads letters(i - 1), so i is a 1-based position in RichTextBox1.Text and must
    ''' lie in 1..Text.Length. At its default of 0, or with empty text, the read throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Declared without an As clause, so it returns Object. Every path ends in Return 0, so the
    ''' result carries nothing and callers use the method only for its effect on button colors. An
    ''' out-of-range i throws only after clearpicture has already run.
    ''' </summary>
    Private Function dehighlighter()
        ' Runs before the text is read, so it still runs when the index read below throws, and all
        ' coloring by the Select Case happens after it.
        clearpicture()
        Dim letter As Char
        Dim letters() As Char = RichTextBox1.Text.ToCharArray
        ' Converts the 1-based i to a 0-based array index: with text "Hi" and i = 2, letters(1) is
        ' 'i'.
        letter = letters(i - 1)
        ' Asc returns the character code, and subtracting 32 shifts printable ASCII 32 to 126 onto
        ' 0 to 94; every value in 0..94 has a case. Anything else matches no case and colors
        ' nothing, such as a line feed (10 - 32 = -22) or DEL (127 - 32 = 95).
        Select Case Asc(letter) - 32
            ' Cases 91/59, 93/61 and 92/60 are '{' and '[', '}' and ']', '|' and '\'. Each pair
            ' shares one base button, and only the first character of each pair also lights
            ' Button54.
            Case 91
                ' FromArgb with three arguments gives full alpha. The same RGB 186, 208, 246 is
                ' repeated in every branch, so changing the color means editing each of these
                ' lines.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            Case 59
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            Case 93
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            Case 61
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            Case 92
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button17.BackColor = Color.FromArgb(186, 208, 246)
            Case 60
                Button17.BackColor = Color.FromArgb(186, 208, 246)
            ' Cases 16 to 25 are the digits '0' to '9' (48 - 32 = 16). Each lights one button
            ' alone, and the symbols in cases 1, 32, 3, 4, 5, 62, 6, 10, 8 and 9 reuse these same
            ' buttons with a companion.
            Case 16
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            Case 17
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            Case 18
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            Case 19
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            Case 20
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            Case 21
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            Case 22
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            Case 23
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            Case 24
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            Case 25
                Button3.BackColor = Color.FromArgb(186, 208, 246)
            ' Case 64 is '`' (96 - 32) and case 94 is '~' (126 - 32); both light Button1, and '~'
            ' adds Button43.
            Case 64
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            Case 94
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            ' Cases 1, 32, 3, 4 and 5 are '!', '@', '#', '$' and '%', which light Button43 with
            ' the button of digits '1' to '5'. For example, '@' is 64 - 32 = 32 and lights
            ' Button43 and Button13, the button that case 18 lights for '2'.
            Case 1
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            Case 32
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            Case 3
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            Case 4
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            Case 5
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            ' From '^' on, the companion is Button54: '^', '&', '*', '(' and ')' (cases 62, 6, 10,
            ' 8, 9) pair it with the buttons of '6', '7', '8', '9' and '0'.
            Case 62
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            Case 6
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            Case 10
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            Case 8
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button3.BackColor = Color.FromArgb(186, 208, 246)
            Case 9
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            ' Case 63 '_' and case 11 '+' pair Button54 with the buttons that case 13 '-' and case
            ' 29 '=' light alone.
            Case 63
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button6.BackColor = Color.FromArgb(186, 208, 246)
            Case 11
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            Case 29
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' Cases 65 to 90 are lowercase 'a' to 'z', and each lights a single button; 'a' is 97
            ' - 32 = 65, giving Button29.
            Case 65
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            Case 66
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            Case 67
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 68
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            Case 69
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 70
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 71
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            Case 72
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            Case 73
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 74
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 75
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 76
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            Case 77
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 78
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 79
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 80
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            Case 81
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 82
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 83
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 84
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 85
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 86
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            Case 87
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 88
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 89
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            Case 90
                Button53.BackColor = Color.FromArgb(186, 208, 246)
            ' Case 0 is the space character, 32 - 32.
            Case 0
                Button55.BackColor = Color.FromArgb(186, 208, 246)
            ' Cases 33 to 58 are uppercase 'A' to 'Z'. Each lights the same button as the
            ' lowercase letter 32 codes higher, plus a companion: 'A' gives 33, lighting Button43
            ' with Button29 as for 'a'. The companion is fixed per letter rather than by one
            ' range.
            Case 33
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            Case 34
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            Case 35
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 36
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            Case 37
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 38
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 39
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            ' Letters 'H' to 'P' (cases 40 to 48), 'U' (53) and 'Y' (57) use Button54 as
            ' companion; the other uppercase letters use Button43.
            Case 40
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            Case 41
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 42
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 43
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 44
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            Case 45
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 46
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 47
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 48
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            Case 49
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 50
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 51
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 52
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 53
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 54
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            Case 55
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 56
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 57
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            Case 58
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button53.BackColor = Color.FromArgb(186, 208, 246)
            ' Cases 31, 30 and 28 are '?', '>' and '<'. They pair Button54 with the buttons that
            ' '/', '.' and ',' (cases 15, 14, 12) light alone.
            Case 31
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            Case 30
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            Case 28
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button46.BackColor = Color.FromArgb(186, 208, 246)
            Case 15
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            Case 14
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            Case 12
                Button46.BackColor = Color.FromArgb(186, 208, 246)
            ' Case 7 is the apostrophe and case 2 the double quote, sharing Button35. Case 27 ';'
            ' and case 26 ':' share Button32 in the same way, with Button54 added for the second
            ' character of each pair.
            Case 7
                Button35.BackColor = Color.FromArgb(186, 208, 246)
            Case 2
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button35.BackColor = Color.FromArgb(186, 208, 246)
            Case 26
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            Case 27
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            Case 13
                Button6.BackColor = Color.FromArgb(186, 208, 246)
        End Select
        ' Reached for every character, matched or not; the 0 is boxed into the Object return.
        Return 0
    End Function
End Class
End Namespace

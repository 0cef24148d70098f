' Highlights the on-screen buttons that correspond to one character of RichTextBox1's text. The
' class field i picks the character by 1-based position, and dehighlighter turns it into an index
' by subtracting 32 from its character code. A Select Case then tints either one button or a pair
' of buttons light blue. Every printable ASCII character from space to tilde has its own case.
' Callers must set i to a valid position before calling dehighlighter, and clearpicture runs first
' on each call.
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.Win32
Namespace WindowsApplication1
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The buttons dehighlighter can tint. Which character lights which button is set only by the
    ''' Select Case below; the numbers in the button names follow no order of character codes.
    ''' </summary>
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button43 As System.Windows.Forms.Button
    Friend WithEvents Button55 As System.Windows.Forms.Button
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button24 As System.Windows.Forms.Button
    Friend WithEvents Button25 As System.Windows.Forms.Button
    Friend WithEvents Button26 As System.Windows.Forms.Button
    Friend WithEvents Button27 As System.Windows.Forms.Button
    Friend WithEvents Button28 As System.Windows.Forms.Button
    Friend WithEvents Button29 As System.Windows.Forms.Button
    Friend WithEvents Button30 As System.Windows.Forms.Button
    Friend WithEvents Button31 As System.Windows.Forms.Button
    Friend WithEvents Button32 As System.Windows.Forms.Button
    Friend WithEvents Button33 As System.Windows.Forms.Button
    Friend WithEvents Button34 As System.Windows.Forms.Button
    Friend WithEvents Button35 As System.Windows.Forms.Button
    Friend WithEvents Button37 As System.Windows.Forms.Button
    Friend WithEvents Button39 As System.Windows.Forms.Button
    Friend WithEvents Button40 As System.Windows.Forms.Button
    Friend WithEvents Button41 As System.Windows.Forms.Button
    Friend WithEvents Button44 As System.Windows.Forms.Button
    Friend WithEvents Button45 As System.Windows.Forms.Button
    Friend WithEvents Button46 As System.Windows.Forms.Button
    Friend WithEvents Button47 As System.Windows.Forms.Button
    Friend WithEvents Button48 As System.Windows.Forms.Button
    Friend WithEvents Button49 As System.Windows.Forms.Button
    Friend WithEvents Button50 As System.Windows.Forms.Button
    Friend WithEvents Button51 As System.Windows.Forms.Button
    Friend WithEvents Button52 As System.Windows.Forms.Button
    Friend WithEvents Button53 As System.Windows.Forms.Button
    Friend WithEvents Button54 As System.Windows.Forms.Button

    ''' <summary>
    ''' The 1-based position in RichTextBox1.Text that dehighlighter reads. It must be from 1 to the
    ''' text length. A value of 0, a value past the end, or an empty text makes the array index
    ''' below out of range and throws IndexOutOfRangeException.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Clear buttons back color
    ''' </summary>
    Private Function dehighlighter()
        ' Runs before any tint is applied, so whatever clearpicture does to the buttons happens
        ' first and this call's tint is the last write.
        clearpicture()
        Dim letter As Char
        ' ToCharArray returns a new array of the whole current text on each call, so edits made to
        ' the box before the call are seen.
        Dim letters As Char() = RichTextBox1.Text.ToCharArray()
        ' Subtracting 1 turns the 1-based i into a 0-based index. For example, i = 1 reads the
        ' first character.
        letter = letters(i - 1)

        ' Subtracting 32 maps space (code 32) to 0 and tilde (code 126) to 94. The cases cover
        ' every value from 0 to 94 exactly once, so each printable ASCII character tints
        ' something. Characters outside that range, such as a newline (10 - 32 = -22) or a tab,
        ' match no case and leave the buttons as clearpicture left them. Every tint uses the same
        ' colour, 186, 208, 246.
        Select Case Asc(letter) - 32
            ' Pairs follow a pattern: a character lights a base button alone, and a related
            ' character lights that same base button together with Button43 or Button54. Here '{'
            ' (123 - 32 = 91) lights Button54 and Button19, while '[' (91 - 32 = 59, next case)
            ' lights Button19 alone.
            Case 91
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
            ' The digits '0' to '9' (codes 48 to 57) map to values 16 to 25, and each lights a
            ' single button. For example, '0' gives 48 - 32 = 16 and lights Button9, and '1' gives
            ' 17 and lights Button14.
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
            ' The backquote (96 - 32 = 64) lights Button1 alone, and the tilde (126 - 32 = 94)
            ' lights Button43 together with Button1.
            Case 64
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            Case 94
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            ' The symbols '!', '@', '#', '$' and '%' (values 1, 32, 3, 4, 5) pair Button43 with
            ' the buttons of digits 1 to 5. For example, '@' is 64 - 32 = 32 and lights Button43
            ' and Button13, the same base button as '2'.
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
            ' The symbols '^', '&', '*', '(' and ')' pair Button54 instead of Button43 with the
            ' buttons of digits 6 to 0. For example, ')' is 41 - 32 = 9 and lights Button54 and
            ' Button9, the same base button as '0'.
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
            Case 63
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button6.BackColor = Color.FromArgb(186, 208, 246)
            Case 11
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' The equals sign (61 - 32 = 29) lights Button5 alone, while '+' (43 - 32 = 11, case
            ' above) adds Button54.
            Case 29
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' The lowercase letters 'a' to 'z' (codes 97 to 122) map to values 65 to 90, and each
            ' lights one button. For example, 'a' gives 97 - 32 = 65 and lights Button29.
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
            ' A space (code 32) is the only character that maps to 0, and it lights Button55
            ' alone.
            Case 0
                Button55.BackColor = Color.FromArgb(186, 208, 246)
            ' The uppercase letters 'A' to 'Z' map to values 33 to 58 and reuse the button of
            ' their lowercase letter. For example, 'A' gives 65 - 32 = 33 and lights Button29, the
            ' same as 'a', plus Button43.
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
            ' From 'H' (72 - 32 = 40) through 'P' (48), the second button is Button54 rather than
            ' Button43. The cases that follow switch between the two: 'U' and 'Y' use Button54,
            ' while 'Q' to 'T', 'V' to 'X' and 'Z' use Button43.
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
            ' The characters '?', '>' and '<' (values 31, 30, 28) light Button54 together with the
            ' base button of '/', '.' and ',' (values 15, 14, 12, cases below). For example, '?'
            ' is 63 - 32 = 31 and lights Button54 and Button44.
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
            ' The apostrophe (39 - 32 = 7) lights Button35 alone, and the double quote (34 - 32 =
            ' 2) lights Button54 and Button35. The colon (value 26) and semicolon (value 27)
            ' follow the same pattern with Button32.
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
            ' The hyphen (45 - 32 = 13) lights Button6 alone, and the underscore (95 - 32 = 63,
            ' case above) lights Button54 and Button6.
            Case 13
                Button6.BackColor = Color.FromArgb(186, 208, 246)
        End Select
        ' The function has no declared return type, so it returns an Object holding 0. That value
        ' is the same on every path and carries no result, so the only effect of a call is the
        ' change to the button colours.
        Return 0
    End Function
End Class
End Namespace

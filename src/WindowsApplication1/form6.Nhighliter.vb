' Drives a typing guide on form6 by showing, for the character at position i in RichTextBox1,
' which on-screen key buttons to press and which hand images to display. nhighliter reads that one
' character, takes its Asc code and lets a single Select Case branch colour one or two buttons
' with a shared highlight colour. The same branch loads a left or right image into PictureBox1 or
' PictureBox2 and a companion image into the other box. The index i and the clearpicture routine
' are form members used across the class, so i must hold a valid index before each call, and only
' some branches call clearpicture first. Codes in the first Case list are handled by naming an Alt
' key code in Label17 instead of a key image.
Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every path returns the boxed Integer 0, because a Function without an As clause returns
    ''' Object. All useful work is done through side effects on the form's buttons, picture boxes
    ''' and label. A code matched by no Case, such as 10 or 13, leaves every control exactly as it
    ''' was.
    ''' </summary>
    Private Function nhighliter()
        Dim letter As Char
        Dim ua As Integer
        ' The array is rebuilt from the current Text on each call, so it reflects edits made since
        ' the previous call. Indexing it with i throws IndexOutOfRangeException when i is negative
        ' or not below the text length, and that includes any call made while the text is empty.
        Dim letters() As Char = RichTextBox1.Text.ToCharArray
        ' Only this character decides the branch, except for a space, whose branch also reads the
        ' character just before it.
        letter = letters(i)
        ' Asc returns the character's code in the system's ANSI code page. Codes 0 to 127
        ' therefore match ASCII, for example Asc("A") = 65, while the values above 127 in the
        ' first Case depend on that code page.
        ua = Asc(letter)
        ' Case clauses are tested in order and only the first match runs, so no single character
        ' can trigger two branches.
        Select Case ua
            ' Every code in this list gets the same response: Button58 is lit and Label17 gives an
            ' Alt code. No hand image is set by this branch itself, so the picture boxes keep
            ' whatever clearpicture or an earlier call left in them.
            Case 170, 161, 163, 165, 171, 182, 184, 188, 189, 197, 204, 205, 206, 216, 217, 221, 224, 225, 226, 227, 228, 233, 243, 183, 207, 212, 214, 222, 131, 132, 133, 134, 135, 136, 137, 138, 139, 140
                ' clearpicture runs before any assignment in this branch, so the colours and
                ' images set below take effect after whatever it changes rather than being undone
                ' by it.
                clearpicture()
                ' The same RGB value is written for every highlight in the method, so a change of
                ' highlight colour has to be made at each assignment.
                Button58.BackColor = Color.FromArgb(130, 244, 107)
                ' The code is appended in decimal after a literal 0. For example, ua = 170 gives
                ' "To type this character press Alt + 0170", and ua = 131 gives "...Alt + 00131"?
                ' No: it gives "...Alt + 0131", since 131 is simply appended after the single 0.
                Label17.Text = "To type this character press Alt + 0" & ua
            ' The shifted and unshifted forms of a key share one main button: 123 lights Button19
            ' together with Button54, while 91 below lights Button19 alone. Shifted codes add
            ' Button54 when the main image sits in PictureBox2, or Button43 when it sits in
            ' PictureBox1. They also put left5 or right5 in the other box where the unshifted code
            ' puts cs1 or cs2.
            Case 123
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            ' Unshifted pattern: one box gets the hand image. The other box gets cs1 when the
            ' image is in PictureBox2, or cs2 when it is in PictureBox1.
            Case 91
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                PictureBox1.Image = My.Resources.Resources.cs1
                Button19.BackColor = Color.FromArgb(130, 244, 107)
            ' 125 and 93 pair on Button18 in the same way that 123 and 91 pair on Button19.
            Case 125
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 93
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' 124 and 92 pair on Button17, again with Button54 and left5 added for the shifted
            ' code.
            Case 124
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 92
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' Digit codes 48 to 57 each light one button. Codes 49 to 53 put left5 down to left2
            ' in PictureBox1 with cs2, while 48 and 54 to 57 put a right image in PictureBox2 with
            ' cs1.
            Case 48
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 49
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left5
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 50
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left4
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 51
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left3
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            ' 52 and 53 both use left2 but light different buttons, Button11 and Button10, so the
            ' image alone does not identify the key.
            Case 52
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left2
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 53
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left2
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            ' 54 and 55 both use right2, and are told apart only by Button2 and Button7.
            Case 54
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right2
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 55
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right2
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 56
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right3
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 57
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right4
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' 96 and 126 pair on Button1. Because 126 puts left5 in PictureBox1, it follows the
            ' shifted rule by adding Button43 and right5.
            Case 96
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left5
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 126
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' Codes 33 to 37 and 64 are the shifted partners of digits 49 to 53 and reuse their
            ' buttons. For example, 33 lights Button14 like 49, 64 lights Button13 like 50, and 37
            ' lights Button10 like 53. Each keeps its digit's left image and adds Button43 and
            ' right5.
            Case 33
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 64
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 35
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 36
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 37
                clearpicture()
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' 94, 38, 42, 40 and 41 are the shifted partners of 54, 55, 56, 57 and 48. They reuse
            ' Button2, Button7, Button4, Button3 and Button9 and the matching right image, adding
            ' Button54 and left5 in PictureBox1.
            Case 94
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 38
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 42
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 40
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 41
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            ' 95 and 43 are the shifted partners of 45 and 61 further down, sharing Button6 and
            ' Button5 with them.
            Case 95
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 43
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            ' 61 is the last branch that calls clearpicture, and every code after it in the Select
            ' skips that call.
            Case 61
                clearpicture()
                PictureBox2.Image = My.Resources.Resources.right5
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' From here to the end, no branch calls clearpicture. For these codes the method only
            ' adds highlights and replaces images, so a button lit by an earlier call stays
            ' coloured unless something outside this method resets it. Lowercase codes 97 to 122
            ' each light one button, with the opposite box getting cs2 or cs1.
            Case 97
                PictureBox1.Image = My.Resources.Resources.left5
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 98
                PictureBox1.Image = My.Resources.Resources.left2
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 99
                PictureBox1.Image = My.Resources.Resources.left3
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 100
                PictureBox1.Image = My.Resources.Resources.left3
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 101
                PictureBox1.Image = My.Resources.Resources.left3
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 102
                PictureBox1.Image = My.Resources.Resources.left2
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 103
                PictureBox1.Image = My.Resources.Resources.left2
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            ' 104 to 112 put a right image in PictureBox2 with cs1. Codes 113 to 116, 118 to 120
            ' and 122 go back to PictureBox1, while 117 and 121 use PictureBox2.
            Case 104
                PictureBox2.Image = My.Resources.Resources.right2
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 105
                PictureBox2.Image = My.Resources.Resources.right3
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 106
                PictureBox2.Image = My.Resources.Resources.right2
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 107
                PictureBox2.Image = My.Resources.Resources.right3
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 108
                PictureBox2.Image = My.Resources.Resources.right4
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 109
                PictureBox2.Image = My.Resources.Resources.right2
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 110
                PictureBox2.Image = My.Resources.Resources.right2
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 111
                PictureBox2.Image = My.Resources.Resources.right4
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 112
                PictureBox2.Image = My.Resources.Resources.right5
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 113
                PictureBox1.Image = My.Resources.Resources.left5
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 114
                PictureBox1.Image = My.Resources.Resources.left2
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 115
                PictureBox1.Image = My.Resources.Resources.left4
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 116
                PictureBox1.Image = My.Resources.Resources.left2
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 117
                PictureBox2.Image = My.Resources.Resources.right2
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 118
                PictureBox1.Image = My.Resources.Resources.left2
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 119
                PictureBox1.Image = My.Resources.Resources.left4
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 120
                PictureBox1.Image = My.Resources.Resources.left4
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            Case 121
                PictureBox2.Image = My.Resources.Resources.right2
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 122
                PictureBox1.Image = My.Resources.Resources.left5
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.cs2
            ' Space lights Button55 in both branches; only the side changes, and it is chosen from
            ' the character just before the space.
            Case 32
                ' The If operator evaluates only the branch it picks, so letters(i - 1) is read
                ' only when i > 0 and can never be indexed at -1. When i = 0 there is no previous
                ' character, so p = 0.
                Dim p As Integer = If(i > 0, Asc(letters(i - 1)), 0)
                ' If p matches any listed code, right1 goes to PictureBox2. For example, text "hi
                ' " with i = 2 gives p = Asc("i") = 105, which is listed, so right1 and cs1 are
                ' shown. Text "ab " gives p = 98, which is not listed, so the Else branch runs.
                If p = 121 Or p = 89 Or p = 86 Or p = 73 Or p = 79 Or p = 80 Or p = 72 Or p = 74 Or p = 75 Or p = 76 Or p = 78 Or p = 77 Or p = 117 Or p = 105 Or p = 111 Or p = 112 Or p = 104 Or p = 106 Or p = 107 Or p = 108 Or p = 110 Or p = 109 Then
                    PictureBox2.Image = My.Resources.Resources.right1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox1.Image = My.Resources.Resources.cs1
                Else
                    ' The Else branch also covers p = 0 and any character not listed, such as a
                    ' digit, a punctuation mark or another space.
                    PictureBox1.Image = My.Resources.Resources.left1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox2.Image = My.Resources.Resources.cs2
                End If
            ' Uppercase 65 to 90 reuse the button of the lowercase letter 32 codes higher, so 65
            ' and 97 both light Button29. They follow the shifted rule: Button43 with right5 when
            ' the letter's image is in PictureBox1, and Button54 with left5 when it is in
            ' PictureBox2.
            Case 65
                PictureBox1.Image = My.Resources.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 66
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 67
                PictureBox1.Image = My.Resources.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 68
                PictureBox1.Image = My.Resources.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 69
                PictureBox1.Image = My.Resources.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 70
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 71
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' 72 to 80 mirror 104 to 112, keeping the same right image and button and adding
            ' Button54. For example, 73 and 105 both use right3 with Button20.
            Case 72
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 73
                PictureBox2.Image = My.Resources.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 74
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 75
                PictureBox2.Image = My.Resources.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 76
                PictureBox2.Image = My.Resources.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 77
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 78
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 79
                PictureBox2.Image = My.Resources.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 80
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            ' 81 to 84 mirror 113 to 116, keeping the same left image and button and adding
            ' Button43 and right5.
            Case 81
                PictureBox1.Image = My.Resources.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 82
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 83
                PictureBox1.Image = My.Resources.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 84
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' 85 mirrors 117 on Button23 with right2, so it adds Button54 rather than Button43.
            Case 85
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 86
                PictureBox1.Image = My.Resources.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 87
                PictureBox1.Image = My.Resources.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            Case 88
                PictureBox1.Image = My.Resources.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' 89 mirrors 121 on Button25 with right2, and 86, 87, 88 and 90 mirror 118, 119, 120
            ' and 122 on the PictureBox1 side.
            Case 89
                PictureBox2.Image = My.Resources.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 90
                PictureBox1.Image = My.Resources.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.Resources.right5
            ' 63, 62 and 60 are the shifted partners of 47, 46 and 44. They share Button44,
            ' Button45 and Button46 and the same right5, right4 and right3 images.
            Case 63
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 62
                PictureBox2.Image = My.Resources.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 60
                PictureBox2.Image = My.Resources.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 47
                PictureBox2.Image = My.Resources.Resources.right5
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 46
                PictureBox2.Image = My.Resources.Resources.right4
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 44
                PictureBox2.Image = My.Resources.Resources.right3
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' 39 and 34 share Button35, and 59 and 58 share Button32, each pair following the same
            ' unshifted and shifted pattern.
            Case 39
                PictureBox2.Image = My.Resources.Resources.right5
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            Case 34
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 58
                PictureBox2.Image = My.Resources.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.left5
            Case 59
                PictureBox2.Image = My.Resources.Resources.right5
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
            ' 45 pairs with 95 on Button6. This is the last Case and there is no Case Else, so a
            ' code listed nowhere in the Select changes nothing.
            Case 45
                PictureBox2.Image = My.Resources.Resources.right5
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.Resources.cs1
        End Select
        ' The constant result carries no information about which branch ran, so callers can rely
        ' only on the control changes.
        Return 0
    End Function

End Class
End Namespace

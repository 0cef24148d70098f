Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.Security.Cryptography


Namespace WindowsApplication1
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lights the on-screen key for the character at index i of RichTextBox1, plus a Shift button
    ''' where one is needed, and sets both hand pictures. PictureBox1 takes a left image or cs1, and
    ''' PictureBox2 takes a right image or cs2. Every case assigns both picture boxes, so the
    ''' previous character's hand images are always replaced.
    ''' </summary>
    Private Function nhighliter()

        ' letter holds only the one character at i. The space case further down reads the array
        ' again at i - 1 instead of reusing this variable.
        Dim letter As Char
        ' letters keeps the whole text rather than one character so that the space case can look
        ' one position back and choose a hand from the previous character.
        Dim letters As Char()
        ' ToCharArray copies the whole text on every call, even though only the one character at i
        ' is read.
        letters = RichTextBox1.Text.ToCharArray()
        ' i must lie between 0 and the text length minus one. On an empty box, or once i reaches
        ' the end of the text, this indexing throws IndexOutOfRangeException, so the caller has to
        ' stop before going past the last character.
        letter = letters(i)
        ' Asc gives the character's code. Every printable ASCII code from 32 to 126 has exactly
        ' one case below, and Select Case takes the first match, so a second case for a code
        ' already listed would never run. Any other character, such as a line break, a tab or a
        ' non-ASCII letter, matches nothing and leaves every key colour and hand picture as it
        ' was.
        Dim h As Integer = Asc(letter)


        ' Shifted and unshifted characters on the same key light the same button. For example, '!'
        ' (33) lights Button43 and Button14, while '1' (49) lights Button14 alone. Button numbers
        ' do not follow keyboard order: 1 to 5 are Button14 down to Button10, and 6 to 0 are
        ' Button2, Button7, Button4, Button3 and Button9. Find a key's button from its case rather
        ' than by counting.
        Select Case h
            ' Most shifted characters follow one pattern. When PictureBox1 shows the typing image,
            ' Shift is Button43 and PictureBox2 shows right5. When PictureBox2 shows the typing
            ' image, Shift is Button54 and PictureBox1 shows left5. Unshifted characters show cs1
            ' or cs2 for the hand that is not typing.
            Case 123
                ' clearpicture is called before any colour or image is assigned in this case, so
                ' whatever it changes cannot overwrite the highlighting set for this character.
                clearpicture()
                ' '{' is code 123 and shares Button19 with '[' (91). dehighlighter maps 123 - 32 =
                ' 91 to the same pair, Button54 and Button19, so a button change here must be made
                ' in both places.
                PictureBox2.Image = My.Resources.right5
                ' The same highlight colour, RGB 130, 244, 107, is written out separately in every
                ' case, so changing it means changing each occurrence.
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                ' Select Case runs only the body of the matched case. The order of the assignments
                ' inside one case therefore does not change what is finally shown; only the set of
                ' assignments matters.
                PictureBox1.Image = My.Resources.left5
            ' '[' (91) lights Button19 with no Shift button, so PictureBox1 gets cs1 instead of
            ' left5. Comparing this case with the 123 case shows the only differences between the
            ' two characters on one key.
            Case 91
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                PictureBox1.Image = My.Resources.cs1
                Button19.BackColor = Color.FromArgb(130, 244, 107)
            ' '}' (125) and ']' (93) share Button18. dehighlighter resets Button54 and Button18
            ' for 125 - 32 = 93, and Button18 alone for 93 - 32 = 61.
            Case 125
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 93
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '|' (124) and '\' (92) share Button17 and right5. The backslash case tests the
            ' number 92, so no character literal is involved.
            Case 124
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 92
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '0' (48) lights Button9 with right5. ')' (41), further down, uses the same image and
            ' button and adds Button54. dehighlighter resets Button9 for 48 - 32 = 16.
            Case 48
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '1' (49) begins the left-hand digits. Each of '1' to '5' puts a left image in
            ' PictureBox1 and cs2 in PictureBox2.
            Case 49
                clearpicture()
                ' The digit at the end of the image names goes with the key column. The 1, q, a
                ' and z column uses left5, 2, w, s and x use left4, and space uses left1. The 4
                ' and 5 columns both use left2.
                PictureBox1.Image = My.Resources.left5
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '2' (50) uses left4. '@' (64) reuses this key with Button43 and the same left4
            ' image, so both characters show one finger.
            Case 50
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '3' (51) is the only digit that uses left3. '#' (35) pairs with it on Button12.
            Case 51
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '4' (52) and '5' (53) both show left2 but light different buttons, Button11 and
            ' Button10, so the image alone does not tell which key is meant.
            Case 52
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 53
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '6' (54) moves to the right hand: PictureBox2 gets right2 and PictureBox1 falls back
            ' to cs1. From '6' to '0' the right images go right2, right2, right3, right4, right5.
            Case 54
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '7' (55) shares right2 with '6'. Only the lit button, Button7 rather than Button2,
            ' differs between the two cases.
            Case 55
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '8' (56) uses right3 with Button4. Its shifted form '*' (42) lights Button4 again
            ' and adds Button54.
            Case 56
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '9' (57) uses right4 with Button3. '(' (40), further down, uses the same image and
            ' button and adds Button54.
            Case 57
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '`' (96) lights Button1 with left5 and is the unshifted partner of '~' (126) in the
            ' next case.
            Case 96
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '~' (126) lights Button1 plus Button43. dehighlighter resets that same pair for 126
            ' - 32 = 94.
            Case 126
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' '!', '@', '#', '$' and '%' (33, 64, 35, 36, 37) each reuse the left image of their
            ' digit: left5 for '!', left4 for '@', left3 for '#', and left2 for '$' and '%'.
            Case 33
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' '@' is 64, while code 34 is the double quote, handled near the end with Button35.
            ' The cases are ordered by key rather than by code, so search for a code rather than
            ' scanning in sequence.
            Case 64
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 35
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 36
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 37
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' '^' (94) lights Button54 with Button2, the '6' key, and shows right2 and left5.
            ' dehighlighter resets this pair for 94 - 32 = 62.
            Case 94
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '&' (38) pairs with Button7, '*' (42) with Button4, '(' (40) with Button3 and ')'
            ' (41) with Button9. Each keeps the right image of its digit and adds Button54 and
            ' left5.
            Case 38
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 42
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 40
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 41
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '_' (95) and '-' (45, the last case) share Button6, and '+' (43) and '=' (61) share
            ' Button5. Both shifted forms show right5 with left5.
            Case 95
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 43
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '=' (61) lights Button5 alone, with cs1 on the left. dehighlighter resets Button5
            ' for 61 - 32 = 29.
            Case 61
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 'a' (97) lights Button29. dehighlighter resets Button29 when the character at i - 1
            ' gives 97 - 32 = 65, so each letter's button must match in both files.
            Case 97
                ' From here on the cases do not call clearpicture; they only add colour and
                ' images. A button coloured for an earlier character keeps that colour unless it
                ' is reset somewhere else.
                PictureBox1.Image = My.Resources.left5
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'b' (98) uses left2, the same image as 'f', 'g', 'r', 't' and 'v'.
            Case 98
                PictureBox1.Image = My.Resources.left2
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'c' (99), 'd' (100) and 'e' (101) all use left3 but light Button51, Button31 and
            ' Button28.
            Case 99
                PictureBox1.Image = My.Resources.left3
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 100
                PictureBox1.Image = My.Resources.left3
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 101
                PictureBox1.Image = My.Resources.left3
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 102
                PictureBox1.Image = My.Resources.left2
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 103
                PictureBox1.Image = My.Resources.left2
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'h' (104) is the first right-hand letter in code order. 'j', 'm', 'n', 'u' and 'y'
            ' also use right2 with cs1 on the left.
            Case 104
                PictureBox2.Image = My.Resources.right2
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 'i' (105) and 'k' (107) use right3, 'l' (108) and 'o' (111) use right4, and 'p'
            ' (112) uses right5.
            Case 105
                PictureBox2.Image = My.Resources.right3
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 106
                PictureBox2.Image = My.Resources.right2
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 107
                PictureBox2.Image = My.Resources.right3
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 108
                PictureBox2.Image = My.Resources.right4
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 109
                PictureBox2.Image = My.Resources.right2
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 110
                PictureBox2.Image = My.Resources.right2
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 111
                PictureBox2.Image = My.Resources.right4
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 112
                PictureBox2.Image = My.Resources.right5
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 'q' (113) uses left5 with Button16, the same image as 'a' and 'z'.
            Case 113
                PictureBox1.Image = My.Resources.left5
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 114
                PictureBox1.Image = My.Resources.left2
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 's' (115), 'w' (119) and 'x' (120) use left4, the image '2' also uses.
            Case 115
                PictureBox1.Image = My.Resources.left4
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 116
                PictureBox1.Image = My.Resources.left2
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 117
                PictureBox2.Image = My.Resources.right2
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 118
                PictureBox1.Image = My.Resources.left2
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 119
                PictureBox1.Image = My.Resources.left4
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 120
                PictureBox1.Image = My.Resources.left4
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 121
                PictureBox2.Image = My.Resources.right2
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 122
                PictureBox1.Image = My.Resources.left5
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' The space case is the only one that looks at another character. p holds the code of
            ' the character before i, or 0 when i is 0, so the lookup never reads index -1.
            Case 32
                Dim p As Integer = If(i > 0, Asc(letters(i - 1)), 0)
                ' If p is one of the 22 listed codes, the thumb image goes to the right hand;
                ' otherwise it goes to the left. For example, with text "ok " and i = 2, p = 107
                ' ('k') is listed, so right1 is shown. With "ab ", p = 98 is not listed, so left1
                ' is shown.
                If p = 121 Or p = 89 Or p = 86 Or p = 73 Or p = 79 Or p = 80 Or p = 72 Or p = 74 Or p = 75 Or p = 76 Or p = 78 Or p = 77 Or p = 117 Or p = 105 Or p = 111 Or p = 112 Or p = 104 Or p = 106 Or p = 107 Or p = 108 Or p = 110 Or p = 109 Then
                    ' Button55 is lit in both branches. The branches differ only in which picture
                    ' box gets the thumb image and which gets the resting cs image.
                    PictureBox2.Image = My.Resources.right1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox1.Image = My.Resources.cs1
                Else
                    ' A space at the start of the text (i = 0, p = 0), or after a digit,
                    ' punctuation mark or another space, lands here, because none of those codes
                    ' is in the list.
                    PictureBox1.Image = My.Resources.left1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox2.Image = My.Resources.cs2
                End If
            ' Upper-case letters reuse the button and image of their lower-case letter and add a
            ' Shift button. 'A' (65) lights Button43 with Button29, the 'a' key. dehighlighter
            ' resets both for 65 - 32 = 33.
            Case 65
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 66
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 67
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 68
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 69
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 70
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 71
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 'H' (72) is the first upper-case letter that uses a right image, so Shift here is
            ' Button54 and PictureBox1 gets left5.
            Case 72
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 73
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 74
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 75
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 76
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 77
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 78
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 79
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 80
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 'Q' through 'T', and 'V', 'W', 'X' and 'Z', use Button43 and right5 again, with
            ' their lower-case left image in PictureBox1.
            Case 81
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 82
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 83
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 84
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 'U' (85) and 'Y' (89, below) sit among Button43 letters in code order but use
            ' Button54 and right2, the same right image as 'u' and 'y'.
            Case 85
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 86
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 87
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 88
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 89
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 90
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' '?' (63) and '/' (47) share Button44, '>' (62) and '.' (46) share Button45, and '<'
            ' (60) and ',' (44) share Button46. The shifted forms add Button54 and left5 and keep
            ' the same right image.
            Case 63
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 62
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 60
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '/' (47) lights Button44 with cs1 on the left, so no Shift button is lit.
            ' dehighlighter resets Button44 for 47 - 32 = 15.
            Case 47
                PictureBox2.Image = My.Resources.right5
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 46
                PictureBox2.Image = My.Resources.right4
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 44
                PictureBox2.Image = My.Resources.right3
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' The apostrophe (39) and the double quote (34, next case) share Button35 and right5.
            ' The double quote differs only by Button54 and left5.
            Case 39
                PictureBox2.Image = My.Resources.right5
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 34
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' ':' (58) and ';' (59) share Button32 with right5. The colon adds Button54, and
            ' dehighlighter resets that pair for 58 - 32 = 26.
            Case 58
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 59
                PictureBox2.Image = My.Resources.right5
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '-' (45) is the last case and pairs with '_' (95) on Button6. dehighlighter resets
            ' Button6 for 45 - 32 = 13.
            Case 45
                PictureBox2.Image = My.Resources.right5
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

        End Select
        ' The function is declared without a return type, so it returns Object. The value is
        ' always 0 and tells the caller nothing about which case matched.
        Return 0

    End Function


End Class
End Namespace

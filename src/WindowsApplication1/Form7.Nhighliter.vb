Namespace WindowsApplication1
Partial Public Class Form7
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lights the on-screen key for the character at position i of RichTextBox1 and sets both hand
    ''' pictures. PictureBox1 always gets a left-hand picture and PictureBox2 a right-hand one. A
    ''' character with no case below leaves the buttons and pictures as they were.
    ''' </summary>
    Private Function nhighliter() As Object
        ' The character is read again from RichTextBox1 on every call, so the function always sees
        ' the box's current text. i is not declared in this function and is only read here, never
        ' changed, so whatever calls nhighliter must move i on before the next call.
        Dim letter As Char
        ' ToCharArray copies the whole text on every call, so each call costs time in proportion
        ' to the lesson length.
        Dim letters As Char() = RichTextBox1.Text.ToCharArray()
        ' i must lie between 0 and Length - 1. On empty text, or once i reaches the end of the
        ' text, this index throws IndexOutOfRangeException.
        letter = letters(i)
        ' For the characters handled here, Asc gives the ASCII code. For example, 'A' gives 65 and
        ' 'a' gives 97.
        Dim ua As Integer = Asc(letter)
        ' Select Case runs only the first matching case. Each code appears once now, so a
        ' duplicate added later would never run. Line breaks, tabs and any other unlisted code
        ' match nothing.
        Select Case ua
            ' Cases come in pairs that share one physical key. '{' and '[' both light Button19,
            ' '}' and ']' Button18, '|' and '\' Button17. Moving a key to another button means
            ' changing both cases of its pair.
            Case 123
                ' In cases 123 down to 61, clearpicture runs before any image or colour in the
                ' case is set. Whatever it resets is therefore reset before the new highlight, not
                ' after, and moving the call below the assignments would let it act on the colours
                ' and pictures just set.
                clearpicture()
                ' '{' is Shift plus the '[' key. Every case in this group, from 123 to 92, puts
                ' right5 in PictureBox2.
                PictureBox2.Image = My.Resources.right5
                ' Shifted characters typed by the right hand light Button54 along with the base
                ' key, and PictureBox1 shows left5. The highlight colour is written out in every
                ' case, so a change to it must reach all of them.
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '[' (91) is the unshifted form of case 123. It uses the same Button19 and right5,
            ' but adds no Button54 and shows cs1 in place of left5.
            Case 91
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                ' Unshifted keys typed by the right hand put cs1 in PictureBox1. Unshifted keys
                ' typed by the left hand put cs2 in PictureBox2.
                PictureBox1.Image = My.Resources.cs1
                Button19.BackColor = Color.FromArgb(130, 244, 107)
            ' '}' (125) mirrors '{': Button54 plus Button18, with left5 in PictureBox1.
            Case 125
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' ']' (93) is the unshifted half of the Button18 pair, so it shows cs1 rather than
            ' left5 and leaves Button54 alone.
            Case 93
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '|' (124) is the shifted half of the Button17 pair, so it follows the same pattern
            ' as '{' and '}'.
            Case 124
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '\' (92) lights Button17 without Button54.
            Case 92
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '0' and ')' share Button9.
            Case 48
                ' '0' (48) goes with the right-hand keys. It shows right5 and cs1, the same
                ' pictures as the bracket keys above, and lights Button9.
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1


            ' The number in the picture name follows the finger column. The 1 key and 'a' use 5,
            ' the 2 key uses 4, the 3 key uses 3, and the 4 and 5 keys use 2. The space bar uses
            ' 1.
            Case 49
                ' Digits 1 to 5 (codes 49 to 53) are typed by the left hand. Each shows a left
                ' picture with cs2 on the right and lights one of Button14 down to Button10, so
                ' '3' (51) gives left3 and Button12.
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 50
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 51
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 52
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '5' (53) shares left2 with '4' (52). Only the button differs: Button10 here,
            ' Button11 there.
            Case 53
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' From '6' (54) on, the digits move to the right hand. '6' shows right2 with Button2,
            ' and its shifted form '^' (case 94) lights the same Button2 plus Button54.
            Case 54
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '7' (55) also uses right2, with Button7, which '&' (case 38) reuses.
            Case 55
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '8' (56) moves to right3 with Button4, the button '*' (case 42) also lights.
            Case 56
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '9' (57) uses right4 and Button3, shared with '(' (case 40).
            Case 57
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' '`' and '~' share Button1.
            Case 96
                ' '`' (96) is typed by the left hand, so this case follows the digit pattern:
                ' left5, cs2 and no Shift button.
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' '~' (126) is the shifted form of '`'. As a left-hand key it lights Button43 rather
            ' than Button54, and PictureBox2 shows right5.
            Case 126
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 33
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' Shifted characters typed by the left hand light Button43 along with the base
                ' key, and PictureBox2 shows right5. Here the base key is Button14, the same
                ' button as '1'.
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' '@' (64) lights Button13, the '2' key, with left4. '#', '$' and '%' below follow the
            ' same pattern with Button12, Button11 and Button10, and left3, left2 and left2.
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

            ' '^', '&', '*', '(' and ')' (94, 38, 42, 40, 41) are the shifted right-hand digits.
            ' Each lights Button54 plus the digit's own button, and its right picture matches the
            ' unshifted digit, so '(' gives right4 like '9'.
            Case 94
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 38
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' '*' (42) keeps right3 from '8'.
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
            ' ')' (41) uses right5 and Button9, matching '0' in case 48.
            Case 41
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' '_' and '-' share Button6. '+' and '=' share Button5.
            Case 95
                ' '_' (95) and '+' (43) are shifted right-hand keys, so both add Button54 and set
                ' left5.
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
            ' '=' (61) is the unshifted half of the Button5 pair, with cs1 and no Button54.
            Case 61
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' From this case on, no case calls clearpicture. A button lit by an earlier call stays
            ' lit unless it was cleared before this function ran.
            Case 97
                ' Every colour assignment in this function sets the highlight, and no line here
                ' sets a colour back. An earlier highlight can therefore only be removed
                ' elsewhere. Both picture boxes are replaced in every case from here to the end,
                ' so only button colours can build up across calls.
                PictureBox1.Image = My.Resources.left5
                ' Lower-case letters (97 to 122) and capitals (65 to 90) are separate cases, so
                ' the Caps Lock state plays no part. 'a' lights Button29 alone, while 'A' lights
                ' Button29 plus Button43.
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'b' (98) uses left2 and Button49. 'B' (case 66) lights the same button together with
            ' Button43.
            Case 98
                PictureBox1.Image = My.Resources.left2
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'c' (99), 'd' (100) and 'e' (101) share left3, with Button51, Button31 and Button28.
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
            ' 'f' (102) and 'g' (103) both use left2, with Button41 and Button37.
            Case 102
                PictureBox1.Image = My.Resources.left2
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 103
                PictureBox1.Image = My.Resources.left2
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' For right-hand lower-case letters the roles swap: the finger picture goes to
            ' PictureBox2 and PictureBox1 gets cs1. 'h' (104) gives right2 with Button34.
            Case 104
                PictureBox2.Image = My.Resources.right2
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 'i' (105) and 'k' (107) use right3. 'j' (106), 'm' (109) and 'n' (110) use right2.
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
            ' 'l' (108) and 'o' (111) use right4, and 'p' (112) uses right5.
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

            ' 'q' (113) is back on the left hand, with left5 and Button16. 'r' and 't' use left2
            ' and 's' uses left4.
            Case 113
                PictureBox1.Image = My.Resources.left5
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 114
                PictureBox1.Image = My.Resources.left2
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 115
                PictureBox1.Image = My.Resources.left4
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 116
                PictureBox1.Image = My.Resources.left2
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' 'u' (117) is a right-hand letter, while 'v' (118), right after it, is left-hand
            ' again with left2 and Button50.
            Case 117
                PictureBox2.Image = My.Resources.right2
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 118
                PictureBox1.Image = My.Resources.left2
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 'w' (119) and 'x' (120) both use left4, with Button24 and Button52.
            Case 119
                PictureBox1.Image = My.Resources.left4
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 120
                PictureBox1.Image = My.Resources.left4
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' 'y' (121) uses right2 with Button25, and 'z' (122) uses left5 with Button53.
            Case 121
                PictureBox2.Image = My.Resources.right2
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 122
                PictureBox1.Image = My.Resources.left5
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' Space lights Button55 and shows a thumb picture, left1 or right1.
            Case 32
                ' p holds the code of the character before the space, or 0 at the start of the
                ' text. The If operator evaluates only the branch it picks, so letters(i - 1) is
                ' never read when i is 0, where the index would be -1.
                Dim p As Integer = If(i > 0, Asc(letters(i - 1)), 0)
                ' The right thumb is shown only when p is the code of y, Y, V, I, O, P, H, J, K,
                ' L, N, M, u, i, o, p, h, j, k, l, n or m. In "hi there" the space follows 'i'
                ' (105) and takes this branch. In "a b" it follows 'a' (97) and goes to Else.
                If p = 121 Or p = 89 Or p = 86 Or p = 73 Or p = 79 Or p = 80 Or p = 72 Or p = 74 Or p = 75 Or p = 76 Or p = 78 Or p = 77 Or p = 117 Or p = 105 Or p = 111 Or p = 112 Or p = 104 Or p = 106 Or p = 107 Or p = 108 Or p = 110 Or p = 109 Then
                    ' The right thumb picture is right1, with cs1 in PictureBox1 as for other
                    ' unshifted right-hand keys.
                    PictureBox2.Image = My.Resources.right1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox1.Image = My.Resources.cs1
                Else
                    ' The left thumb takes every other space, including one at position 0, where p
                    ' is 0.
                    PictureBox1.Image = My.Resources.left1
                    Button55.BackColor = Color.FromArgb(130, 244, 107)
                    PictureBox2.Image = My.Resources.cs2
                End If

            ' Left-hand capitals (A to G, Q to T, V to X and Z) light Button43 plus the lower-case
            ' letter's button, keep that letter's left picture and put right5 in PictureBox2. 'A'
            ' (65) gives left5, Button43 and Button29.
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

            ' Right-hand capitals (H to P, U and Y) mirror this. They light Button54 plus the
            ' letter's button, show the lower-case letter's right picture and put left5 in
            ' PictureBox1. 'H' (72) gives right2 with Button54 and Button34.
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


            ' 'Q' (81) lights Button16 as 'q' does, adding Button43.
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

            ' 'U' (85) sits among the left-hand capitals but follows the right-hand pattern:
            ' Button54, right2 and left5.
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

            ' '?', '>' and '<' light Button44, Button45 and Button46, the same buttons as '/', '.'
            ' and ','.
            Case 63
                ' '?' (63) is the shifted '/' and keeps right5. '>' and '<' keep right4 and right3
                ' from '.' and ','.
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
            ' '/', '.' and ',' (47, 46, 44) are the unshifted forms. They use the same buttons and
            ' right pictures, with cs1 instead of left5 and no Button54.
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
            Case 39
                ' The apostrophe (39) uses right5 with Button35 and no Shift button.
                PictureBox2.Image = My.Resources.right5
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '"' and the apostrophe both use Button35. ':' and ';' both use Button32.
            Case 34
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 58
                ' ':' (58) is Shift plus the ';' key, so it adds Button54 and left5.
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 59
                ' ';' (59) is the unshifted half, with Button32 and cs1.
                PictureBox2.Image = My.Resources.right5
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' '-' and its shifted form '_' both use right5 and both light Button6.
            Case 45
                ' '-' (45) comes last, but each Case tests one exact value, so its place among the
                ' cases does not change which case runs.
                PictureBox2.Image = My.Resources.right5
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

        End Select

        ' Always returns a boxed 0, so nothing about the character is reported back to the caller.
        Return 0
    End Function

End Class
End Namespace

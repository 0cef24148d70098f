Imports System.Management

Namespace WindowsApplication1
Partial Public Class Form2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Lights the on-screen key for the character letters(i) and sets both hand pictures to match.
    ''' Keys on the right side set PictureBox2 to a right-hand image; keys on the left set
    ''' PictureBox1 to a left-hand image. A character with no Case changes nothing.
    ''' </summary>
    Private Function highlighter()

        ' letter holds one Char, which is a single UTF-16 unit. A character outside the Basic
        ' Multilingual Plane therefore arrives as two surrogate units over two calls, and neither
        ' unit matches any Case. The Function has no As clause, so it returns Object, which
        ' compiles only with Option Strict Off.
        Dim letter As Char
        ' ToCharArray copies the whole text on every call, so edits made after this line are not
        ' seen by this call.
        Dim letters As Char() = RichTextBox1.Text.ToCharArray
        ' This throws IndexOutOfRangeException unless 0 <= i < the text length, and so it always
        ' throws when RichTextBox1 is empty.
        letter = letters(i)
        ' Asc returns the plain character code for ASCII characters, e.g. "a" gives 97. Characters
        ' outside ASCII go through the system ANSI code page and are not expected to match any
        ' Case below.
        Dim a As Integer = Asc(letter)
        ' In every Case one hand gets a numbered finger picture and the other gets cs1 (left) or
        ' cs2 (right). Codes with no Case, such as tab (9) or line feed (10), leave the previous
        ' highlight and pictures on screen.
        Select Case a
            ' Shifted characters light two buttons: the key itself, plus Button54 for right-side
            ' keys or Button43 for left-side keys. The other hand then shows a 5 picture instead
            ' of cs1/cs2. "{" uses the same Button19 as "[" plus Button54 and left5.
            Case 123 '{
                ' Each Case from here through Case 90 calls clearpicture before any color or image
                ' is set. Whatever clearpicture changes therefore happens before this Case's own
                ' assignments, not after them. Moving the call below the assignments would reverse
                ' that order.
                clearpicture()
                ' right5 is the right-hand picture shared by "[", "]", "\", "0", "=", "p", "-",
                ' "/", ";" and the apostrophe. It is also set for every shifted left-side key,
                ' such as "A" or "!".
                PictureBox2.Image = My.Resources.right5
                ' Color.FromArgb with three arguments builds an opaque color from red 130, green
                ' 244 and blue 107. Every highlight in this method uses that same triple, so
                ' changing the highlight color means editing each assignment one by one.
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                ' Right-side shifted Cases set PictureBox1 last. Left-side Cases set PictureBox1
                ' first and PictureBox2 last. Both pictures are assigned before the method
                ' returns, so the order within a Case does not change what ends up in either box.
                PictureBox1.Image = My.Resources.left5
            ' 91 is "[", the unshifted form of "{" on the same Button19.
            Case 91
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                ' Compared with Case 123, this Case drops Button54 and swaps left5 for cs1. The
                ' Button19 and right5 lines must stay the same as Case 123's, so both forms of the
                ' key light the same button and finger picture.
                PictureBox1.Image = My.Resources.cs1
            Case 125 '}
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' Trace for "}": Asc gives 125, so Button54 and Button18 are lit, PictureBox2
                ' shows right5 and PictureBox1 shows left5.
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 93 is "]", the unshifted form of "}" on Button18.
            Case 93
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                ' "]" lights Button18 alone, the same key button that Case 125 pairs with
                ' Button54.
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 124 '|
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "|" shares Button17 with "\" in Case 92. Only Button54 and the left5 picture
                ' tell the two apart.
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            Case 92 '\
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' The digit cases 48 to 57 never light a shift button.
            Case 48 '0
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                ' Button9 also lights for ")" in Case 41, where Button54 is added and PictureBox1
                ' gets left5 instead of cs1.
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 49 '1
                clearpicture()
                ' Along the left digits the picture number falls as the key moves inward. "1"
                ' gives left5, "2" left4, "3" left3, and both "4" and "5" give left2.
                PictureBox1.Image = My.Resources.left5
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 50 '2
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                ' left4 is shared by "2", "@", "s", "w" and "x". All of them set PictureBox1 to
                ' it.
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 51 '3
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                ' left3 is shared by "3", "#", "c", "d" and "e".
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 52 '4
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                ' left2 is the busiest left picture. It is used for "4", "5", "$", "%", "b", "f",
                ' "g", "r", "t" and "v".
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' "5" uses the same left2 picture as "4". Likewise "6" and "7" below share right2.
            Case 53 '5
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                ' Button10 belongs to "5" and, together with Button43, to "%" in Case 37.
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 54 '6
                clearpicture()
                ' right2 covers "6", "7", "^", "&", "h", "j", "m", "n", "u", "y" and their
                ' capitals. On the right side it is the counterpart of left2.
                PictureBox2.Image = My.Resources.right2
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 55 '7
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 56 '8
                clearpicture()
                ' right3 is used for "8", "*", "i", "k", "," and "<".
                PictureBox2.Image = My.Resources.right3
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 57 '9
                clearpicture()
                ' right4 is used for "9", "(", "l", "o", "." and ">".
                PictureBox2.Image = My.Resources.right4
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 96 '`
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' "`" lights Button1 with the left5 picture, the same picture as "1", "q", "a" and
                ' "z".
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 126 '~
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' "~" is the shifted form of "`" on Button1, so Button43 lights with it. Because
                ' the key is on the left, PictureBox2 shows right5 here rather than cs2. Trace:
                ' Asc gives 126, so Button43 and Button1 light, with left5 and right5 on the two
                ' hands.
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 33 '!
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                ' "!" pairs with "1" on Button14. Case 49 lights Button14 alone and shows cs2 on
                ' the right.
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 64 '@
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                ' "@" keeps the left4 picture of "2" and adds Button43 to Button13.
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 35 '#
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                ' "#" keeps the left3 picture of "3" on Button12.
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 36 '$
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                ' "$" and "%" both keep left2, like "4" and "5". Only the key button differs:
                ' Button11 here, Button10 below.
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 37 '%
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 94 is "^", shift plus the "6" key (Button2).
            Case 94
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "^" uses right2, the same picture as "6", so shifting changes only the added
                ' Button54 and the left5 on the other hand.
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 38 is "&", shift plus the "7" key (Button7).
            Case 38
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "&" and "^" differ only in the key button: Button7 here, Button2 above.
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 42 is "*", shift plus the "8" key (Button4).
            Case 42
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "*" keeps the right3 picture of "8".
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 40 is "(", shift plus the "9" key (Button3).
            Case 40
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "(" keeps the right4 picture of "9".
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 41 is ")", shift plus the "0" key (Button9).
            Case 41
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 43 is "+", shift plus the "=" key (Button5).
            Case 43
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "+" lights Button5, the same button Case 61 lights for "=". Both show right5.
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 61 is "=".
            Case 61
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                ' "=" leaves Button54 dark and puts cs1 on the left hand, the usual pattern for an
                ' unshifted right-side key.
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 97 is "a". Lower-case letters 97 to 122 never light a shift button.
            Case 97
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' "a" lights Button29 with left5. Case 65 lights the same Button29 and adds
                ' Button43, so edits to one should be copied to the other.
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 98 is "b".
            Case 98
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                ' "b" and "v" both use left2, with Button49 and Button50 as their key buttons.
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 99 is "c".
            Case 99
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                ' "c", "d" and "e" all use left3. Only their key buttons, Button51, Button31 and
                ' Button28, differ.
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 100 is "d".
            Case 100
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 101 'e
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 102 'f
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                ' "f" and "g", like "r", "t", "v" and "b", share left2, so six letters map to the
                ' same left picture.
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 103 'g
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 104 'h
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                ' "h" is the first lower-case right-side letter here. It sets PictureBox2 first
                ' and puts cs1 on PictureBox1.
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 105 'i
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                ' "i" and "k" share right3 but light Button20 and Button40 respectively.
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 106 'j
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 107 'k
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 108 'l
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                ' "l" and "o" share right4, lighting Button33 and Button22.
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 109 'm
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 110 'n
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 111 'o
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 112 'p
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                ' "p" is the only lower-case letter that uses right5.
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 113 'q
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' "q" lights Button16 with left5, the same picture as "a" and "z".
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 114 'r
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 115 's
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                ' "s", "w" and "x" share left4 with Button39, Button24 and Button52.
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 116 't
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 117 'u
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                ' "u", "y", "j", "h", "m" and "n" all use right2.
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 118 'v
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 119 'w
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 120 'x
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 121 'y
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 122 'z
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' "z" lights Button53. Its capital, Case 90, adds Button43 and swaps cs2 for
                ' right5.
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 32 is the space bar (Button55). It is the only Case that uses left1.
            Case 32
                clearpicture()
                ' Space lights Button55 only. Like a left-side key, it puts cs2 on PictureBox2
                ' instead of a numbered right picture.
                PictureBox1.Image = My.Resources.left1
                Button55.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' 65 is "A". Each upper-case letter is its lower-case code minus 32 and lights the
            ' same key button, so "A" (65) pairs with "a" (97) on Button29. Keep both Cases in
            ' step when a key button changes.
            Case 65
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                ' Trace for "A": Asc gives 65, so Button43 and Button29 light, PictureBox1 shows
                ' left5 and PictureBox2 shows right5. Lower-case "a" gives 97 and lights only
                ' Button29.
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 66 is "B".
            Case 66
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                ' Left-side capitals keep their lower-case left picture, here left2 for "B", and
                ' set PictureBox2 to right5 instead of cs2.
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 67 is "C".
            Case 67
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 68 is "D".
            Case 68
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 69 is "E".
            Case 69
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 70 is "F".
            Case 70
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 71 is "G".
            Case 71
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 72 is "H", a right-side key, so Button54 is lit and the left hand shows left5.
            Case 72
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                ' Right-side capitals swap the shift button. "H" lights Button54 instead of
                ' Button43 and keeps the right2 picture of "h".
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 73 is "I".
            Case 73
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "I" keeps right3 from "i" on Button20.
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 74 is "J".
            Case 74
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 75 is "K".
            Case 75
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 76 is "L".
            Case 76
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 77 is "M".
            Case 77
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 78 is "N".
            Case 78
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 79 is "O".
            Case 79
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 80 is "P".
            Case 80
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "P" keeps right5 from "p". Its only additions over Case 112 are Button54 and
                ' left5.
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 81 is "Q".
            Case 81
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                ' "Q" lights Button43 with Button16 and left5, matching "q" plus the shift button.
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 82 is "R".
            Case 82
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 83 is "S".
            Case 83
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 84 is "T".
            Case 84
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 85 is "U".
            Case 85
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "U" is the right-side counterpart to the left-side capitals around it, so it
                ' uses Button54 rather than Button43.
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 86 is "V".
            Case 86
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 87 is "W".
            Case 87
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 88 is "X".
            Case 88
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 89 is "Y".
            Case 89
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 90 is "Z".
            Case 90
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' 63 is "?", shift plus the "/" key (Button44).
            Case 63
                PictureBox2.Image = My.Resources.right5
                ' "?" keeps the right5 picture of "/" and adds Button54. PictureBox1 shows left5.
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 62 is ">", shift plus the "." key (Button45).
            Case 62
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' ">" lights Button54 and Button45 and uses right4, the same picture Case 46 uses
                ' for ".".
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 60 is "<", shift plus the "," key (Button46).
            Case 60
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "<" and "," share Button46 and right3. Only Button54 and the left picture
                ' differ.
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 47 is "/".
            Case 47
                PictureBox2.Image = My.Resources.right5
                ' "/" lights Button44 alone, with cs1 on the left hand.
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 46 is ".".
            Case 46
                PictureBox2.Image = My.Resources.right4
                ' "." lights Button45 with right4, one step left of "/" on right5.
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 44 is ",".
            Case 44
                PictureBox2.Image = My.Resources.right3
                ' "," lights Button46 with right3.
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 39 is the apostrophe, on the same Button35 as the double quote.
            Case 39
                PictureBox2.Image = My.Resources.right5
                ' The apostrophe uses right5, the same as ";", "/", "-" and "=".
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 34 is the double quote, shift plus Button35.
            Case 34
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' The double quote lights Button54 and Button35 and shows left5, following the
                ' same shifted pattern as ":" and "?".
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 58 is ":", shift plus the ";" key (Button32).
            Case 58
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' ":" lights Button32 with Button54. Case 59 lights Button32 alone.
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' 59 is ";".
            Case 59
                PictureBox2.Image = My.Resources.right5
                ' ";" uses right5 with cs1 on the left, the unshifted form of Case 58.
                Button32.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' 45 is "-".
            Case 45
                PictureBox2.Image = My.Resources.right5
                ' "-" lights Button6 with right5. "_" in Case 95 reuses Button6 and adds Button54.
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' 95 is "_", shift plus the "-" key (Button6).
            Case 95
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                ' "_" is the last Case, so any code above 126 and any code not listed, such as
                ' carriage return (13), falls through the Select with no change.
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
        End Select
        ' The result is always 0 whichever Case ran, so it tells a caller nothing about the
        ' character.
        Return 0
    End Function


End Class
End Namespace

Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Restores the on-screen key for the character just typed, at one-based position i in
    ''' RichTextBox1. Every branch only resets that key, and Shift where used, to its normal look. A
    ''' character with no matching case changes nothing. Always returns 0, and with no As clause the
    ''' return type is Object.
    ''' </summary>
    Private Function dehighlighter()
        ' Holds the single character whose code picks the branch below. Between them, the cases
        ' give every printable ASCII character, from space at 0 to '~' at 94 after the
        ' subtraction, exactly one branch. Any other code matches no case, and the method returns
        ' without changing a control.
        Dim letter As Char
        ' ToCharArray takes a fresh copy of the whole text on each call, so the index below counts
        ' from the start of the text as it is now.
        Dim letters() As Char = RichTextBox1.Text.ToCharArray
        ' i must be between 1 and the text length. i = 1 reads the first character. With i = 0, an
        ' empty box or i past the end, the array index throws IndexOutOfRangeException.
        letter = letters(i - 1)
        ' Asc minus 32 makes space 0 and printable ASCII 1 to 94. For example, 'a' (97) gives 65
        ' and '{' (123) gives 91. Control characters such as a line break (10 gives -22) are
        ' negative and match no case. Select Case runs only the first matching case, so every case
        ' value must stay unique or later branches become unreachable.
        Select Case Asc(letter) - 32
            ' '{' (123) gives 91. Shifted characters also restore a Shift button (Button54 or
            ' Button43, fixed per case). The unshifted '[' at 59 resets only Button19 and leaves
            ' Shift alone.
            Case 91
                ' blink2 is not local to this method. Every printable non-space branch sets it to
                ' False before restoring its key, so after this call it is False whenever such a
                ' character was read.
                blink2 = False
                ' Shift is restored in the same branch as its key. Otherwise Shift would stay
                ' coloured after a shifted character is typed.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                ' Font, caption and colour are reset together, so a key changed in any one of
                ' these returns fully to its normal look.
                Button19.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' This is the only place the method sets Button19's resting caption. A caption
                ' changed elsewhere must be changed here and in the '[' branch, or the key will
                ' show the old text after it is typed.
                Button19.Text = " {   ["
                ' 186, 208, 246 is the resting light blue used for every key and Shift button in
                ' this method. Changing the resting colour means changing it in every branch,
                ' including the space and Button58 branches.
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            ' '[' (91) gives 59.
            Case 59
                ' '[' reaches the same Button19 as '{' but leaves Button54 with whatever colour it
                ' already has.
                blink2 = False
                ' If the Kruti Dev 011 face is not installed, the Font constructor substitutes a
                ' default family rather than failing, so the caption still shows but in another
                ' typeface.
                Button19.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button19.Text = " {   ["
                Button19.BackColor = Color.FromArgb(186, 208, 246)
            ' '}' (125) gives 93 and needs Shift. ']' (93) gives 61 below and does not.
            Case 93
                ' '}' is 125, and 125 minus 32 is 93. It restores Button54 together with Button18.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button18.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button18.Text = "  }     ]"
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            ' ']' (93) minus 32 gives 61. It lands on the same Button18 as '}' but does not touch
            ' Shift.
            Case 61
                blink2 = False
                Button18.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button18.Text = "  }     ]"
                Button18.BackColor = Color.FromArgb(186, 208, 246)
            ' '|' (124) gives 92 and needs Shift. '\' (92) gives 60 below.
            Case 92
                ' '|' is 124, so 124 minus 32 gives 92. It resets Button54 and Button17.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                ' Visual Basic string literals have no escape sequences, so the backslash in
                ' Button17's caption is a literal character and needs no doubling.
                Button17.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button17.Text = " |   \"
                Button17.BackColor = Color.FromArgb(186, 208, 246)
            ' '\' (92) gives 60 and shares Button17 with '|', without Shift.
            Case 60
                blink2 = False
                Button17.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button17.Text = " |   \"
                Button17.BackColor = Color.FromArgb(186, 208, 246)
            ' Digits '0' to '9' (48 to 57) give 16 to 25. These branches never touch either Shift
            ' button.
            Case 16
                ' '0' (48) gives 16 and restores Button9, the same key ')' restores in Case 9
                ' together with Button54.
                blink2 = False
                Button9.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button9.Text = "  )   0"
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            ' '1' (49) gives 17. Button14 is also reached by '!' in Case 1, which adds Button43.
            Case 17
                blink2 = False
                Button14.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button14.Text = "   !     1"
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            ' '2' (50) gives 18. Button13 is shared with '@' in Case 32.
            Case 18
                blink2 = False
                Button13.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button13.Text = "  @    2"
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            ' '3' (51) gives 19. Button12 is shared with '#' in Case 3.
            Case 19
                blink2 = False
                Button12.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button12.Text = "  #    3"
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            ' '4' (52) gives 20, and Button11 is shared with '$' in Case 4.
            Case 20
                blink2 = False
                Button11.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button11.Text = "  $    4"
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            ' '5' (53) gives 21, and Button10 is shared with '%' in Case 5.
            Case 21
                blink2 = False
                Button10.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button10.Text = "  %     5"
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            ' '6' (54) gives 22. Button2 is shared with '^' in Case 62, which restores Button54.
            Case 22
                blink2 = False
                Button2.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button2.Text = "  ^     6"
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            ' '7' (55) gives 23. Button7 is shared with '&' in Case 6.
            Case 23
                blink2 = False
                Button7.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' A single ampersand in a caption is read as a mnemonic marker. Doubling it makes
                ' the button show one literal '&'.
                Button7.Text = " &&   7"
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            ' '8' (56) gives 24. Button4 is shared with '*' in Case 10.
            Case 24
                blink2 = False
                Button4.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button4.Text = " *   8"
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            ' '9' (57) gives 25, the last digit. Button3 is shared with '(' in Case 8.
            Case 25
                blink2 = False
                Button3.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button3.Text = " (   9"
                Button3.BackColor = Color.FromArgb(186, 208, 246)
            ' '`' (96) gives 64 and '~' (126) gives 94. Both reset Button1, but only '~' also
            ' restores Shift (Button43).
            Case 64
                ' Because 32 is subtracted first, Case 64 is '`' (96), not '@' (64). '@' lands in
                ' Case 32 further down.
                blink2 = False
                Button1.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button1.Text = "   ~      ` "
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            ' '~' is 126, the highest printable ASCII code, so 94 is the top of the ASCII range
            ' this switch covers.
            Case 94
                blink2 = False
                ' This branch restores Button43, not Button54, as do the digit-row symbols '!' to
                ' '%'.
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button1.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button1.Text = "   ~      ` "
                Button1.BackColor = Color.FromArgb(186, 208, 246)
            ' Shifted symbols on the digit row start here. '!' (33) gives 1, '@' (64) gives 32 and
            ' '#' (35) gives 3. Each restores the digit key it shares plus one Shift button.
            Case 1
                ' '!' (33) minus 32 gives 1. Button43 and Button14 are both restored.
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button14.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button14.Text = "   !     1"
                Button14.BackColor = Color.FromArgb(186, 208, 246)
            ' Case 32 is '@', not space. Space is 33 lower, at 0, because of the subtraction.
            Case 32
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button13.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button13.Text = "  @    2"
                Button13.BackColor = Color.FromArgb(186, 208, 246)
            ' '#' (35) gives 3 and restores Button43 and Button12.
            Case 3
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button12.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button12.Text = "  #     3"
                Button12.BackColor = Color.FromArgb(186, 208, 246)
            ' '$' (36) minus 32 gives 4. It restores Button43 and Button11.
            Case 4
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button11.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button11.Text = "  $     4"
                Button11.BackColor = Color.FromArgb(186, 208, 246)
            ' '%' (37) gives 5. It is the last digit-row symbol whose branch restores Button43.
            Case 5
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button10.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button10.Text = "  %     5"
                Button10.BackColor = Color.FromArgb(186, 208, 246)
            ' '^' (94) gives 62. From here the digit-row symbols restore Button54 rather than
            ' Button43.
            Case 62
                ' '^' (94) minus 32 gives 62. Button2 is the same key the digit '6' restores in
                ' Case 22.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button2.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button2.Text = "  ^     6"
                Button2.BackColor = Color.FromArgb(186, 208, 246)
            ' '&' (38) gives 6, '*' (42) gives 10, '(' (40) gives 8 and ')' (41) gives 9.
            Case 6
                ' '&' (38) gives 6. Button7 is reset with the same doubled-ampersand caption as in
                ' Case 23, so both paths leave the key showing one '&'.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button7.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button7.Text = " &&   7"
                Button7.BackColor = Color.FromArgb(186, 208, 246)
            ' '*' (42) gives 10. These Case lines do not run in numeric order, which has no effect
            ' because each value appears only once.
            Case 10
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button4.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button4.Text = " *   8"
                Button4.BackColor = Color.FromArgb(186, 208, 246)
            ' '(' (40) gives 8 and restores Button3, shared with the digit '9'.
            Case 8
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button3.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button3.Text = " (   9"
                Button3.BackColor = Color.FromArgb(186, 208, 246)
            ' ')' (41) gives 9 and restores Button9, shared with the digit '0' in Case 16.
            Case 9
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button9.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button9.Text = "  )   0"
                Button9.BackColor = Color.FromArgb(186, 208, 246)
            ' '_' (95) gives 63 and needs Shift. '-' (45) gives 13 near the end and does not.
            Case 63
                ' '_' (95) minus 32 gives 63. Button6 is restored together with Button54.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button6.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button6.Text = " _   -"
                Button6.BackColor = Color.FromArgb(186, 208, 246)
            ' '+' (43) gives 11 and needs Shift. '=' (61) gives 29 below and does not.
            Case 11
                ' '+' (43) gives 11. Button5 is restored together with Button54.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button5.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button5.Text = "  +   ="
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' '=' (61) gives 29. Button5 is restored without Shift.
            Case 29
                blink2 = False
                Button5.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button5.Text = "  +   ="
                Button5.BackColor = Color.FromArgb(186, 208, 246)
            ' Lowercase 'a' to 'z' (97 to 122) give 65 to 90. They restore only the letter key,
            ' because no Shift was involved.
            Case 65
                ' 'a' (97) minus 32 gives 65. The letter keys are not numbered in alphabetical
                ' order, so the button for a letter cannot be worked out from its code. The
                ' mapping exists only in these branches.
                blink2 = False
                Button29.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button29.Text = " A    a"
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            ' 'b' (98) gives 66 and maps to Button49.
            Case 66
                blink2 = False
                Button49.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button49.Text = "  B    b"
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            ' 'c' (99) gives 67 and maps to Button51.
            Case 67
                blink2 = False
                Button51.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button51.Text = "  C     c"
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 68
                blink2 = False
                Button31.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button31.Text = " D   d"
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            ' 'e' (101) gives 69 and maps to Button28.
            Case 69
                blink2 = False
                Button28.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button28.Text = "  E     e"
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 70
                blink2 = False
                Button41.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button41.Text = "  F     f"
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 71
                blink2 = False
                Button37.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button37.Text = " G   g"
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            Case 72
                blink2 = False
                Button34.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button34.Text = "  H     h"
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            ' 'i' (105) gives 73. Its caption is narrower than most, as the spacing in each
            ' caption is set per key.
            Case 73
                blink2 = False
                Button20.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button20.Text = " I   i"
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 74
                blink2 = False
                Button30.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button30.Text = "  J     j"
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 75
                blink2 = False
                Button40.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button40.Text = "  K     k"
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 76
                blink2 = False
                Button33.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button33.Text = "  L     l"
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            ' 'm' (109) gives 77 and maps to Button47.
            Case 77
                blink2 = False
                Button47.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button47.Text = "  M    m"
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 78
                blink2 = False
                Button48.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button48.Text = "  N    n"
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 79
                blink2 = False
                Button22.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button22.Text = "  O     o"
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 80
                blink2 = False
                Button21.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button21.Text = "  P     p"
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            ' 'q' (113) gives 81 and maps to Button16.
            Case 81
                blink2 = False
                Button16.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button16.Text = "  Q     q"
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 82
                blink2 = False
                Button27.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button27.Text = "  R     r"
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 83
                blink2 = False
                Button39.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button39.Text = "   S      s"
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 84
                blink2 = False
                Button26.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button26.Text = " T   t"
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 85
                blink2 = False
                Button23.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button23.Text = " U   u"
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 86
                blink2 = False
                Button50.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button50.Text = "  V    v"
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            ' 'w' (119) gives 87. Button24's caption has a single space between the two letters.
            Case 87
                blink2 = False
                Button24.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button24.Text = " W w"
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 88
                blink2 = False
                Button52.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button52.Text = " X   x"
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 89
                blink2 = False
                Button25.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button25.Text = " Y   y"
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            ' 'z' (122) gives 90, the last lowercase letter. It maps to Button53.
            Case 90
                blink2 = False
                Button53.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button53.Text = " Z    z"
                Button53.BackColor = Color.FromArgb(186, 208, 246)
            ' Space (32) gives 0. Unlike the key branches, this one does not clear blink2.
            Case 0
                ' Only Button55's back colour is reset here. Its font and caption are left as they
                ' are, so a change made to them elsewhere stays after a space is typed.
                Button55.BackColor = Color.FromArgb(186, 208, 246)
            ' Uppercase 'A' to 'Z' (65 to 90) give 33 to 58. Each resets the same letter key as
            ' its lowercase form, plus one Shift button chosen per letter.
            Case 33
                ' 'A' (65) minus 32 gives 33. A to G restore Button43, as do Q to T, V, W, X and
                ' Z. H to P, U and Y restore Button54 instead.
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button29.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button29.Text = " A    a"
                Button29.BackColor = Color.FromArgb(186, 208, 246)
            Case 34
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button49.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button49.Text = "  B    b"
                Button49.BackColor = Color.FromArgb(186, 208, 246)
            Case 35
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button51.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button51.Text = "  C     c"
                Button51.BackColor = Color.FromArgb(186, 208, 246)
            Case 36
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button31.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button31.Text = " D   d"
                Button31.BackColor = Color.FromArgb(186, 208, 246)
            Case 37
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button28.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button28.Text = "  E     e"
                Button28.BackColor = Color.FromArgb(186, 208, 246)
            Case 38
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button41.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button41.Text = "  F     f"
                Button41.BackColor = Color.FromArgb(186, 208, 246)
            Case 39
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button37.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button37.Text = " G   g"
                Button37.BackColor = Color.FromArgb(186, 208, 246)
            Case 40
                blink2 = False
                ' 'H' (72) gives 40. It is the first uppercase letter whose branch restores
                ' Button54 rather than Button43.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button34.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button34.Text = "  H     h"
                Button34.BackColor = Color.FromArgb(186, 208, 246)
            Case 41
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button20.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button20.Text = " I   i"
                Button20.BackColor = Color.FromArgb(186, 208, 246)
            Case 42
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button30.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button30.Text = "  J     j"
                Button30.BackColor = Color.FromArgb(186, 208, 246)
            Case 43
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button40.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button40.Text = "  K     k"
                Button40.BackColor = Color.FromArgb(186, 208, 246)
            Case 44
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button33.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button33.Text = "  L     l"
                Button33.BackColor = Color.FromArgb(186, 208, 246)
            Case 45
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button47.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button47.Text = "  M    m"
                Button47.BackColor = Color.FromArgb(186, 208, 246)
            Case 46
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button48.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button48.Text = "  N    n"
                Button48.BackColor = Color.FromArgb(186, 208, 246)
            Case 47
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button22.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button22.Text = "  O     o"
                Button22.BackColor = Color.FromArgb(186, 208, 246)
            Case 48
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button21.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button21.Text = "  P     p"
                Button21.BackColor = Color.FromArgb(186, 208, 246)
            Case 49
                blink2 = False
                ' 'Q' (81) gives 49. Q to T return to Button43.
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button16.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button16.Text = "  Q     q"
                Button16.BackColor = Color.FromArgb(186, 208, 246)
            Case 50
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button27.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button27.Text = "  R     r"
                Button27.BackColor = Color.FromArgb(186, 208, 246)
            Case 51
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button39.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button39.Text = "   S      s"
                Button39.BackColor = Color.FromArgb(186, 208, 246)
            Case 52
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button26.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button26.Text = " T   t"
                Button26.BackColor = Color.FromArgb(186, 208, 246)
            Case 53
                blink2 = False
                ' 'U' (85) gives 53. It is the only letter between T and Y that restores Button54.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button23.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button23.Text = " U   u"
                Button23.BackColor = Color.FromArgb(186, 208, 246)
            Case 54
                blink2 = False
                ' 'V' (86) gives 54. It goes back to Button43, as do W and X after it.
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button50.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button50.Text = "  V    v"
                Button50.BackColor = Color.FromArgb(186, 208, 246)
            Case 55
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button24.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button24.Text = " W w"
                Button24.BackColor = Color.FromArgb(186, 208, 246)
            Case 56
                blink2 = False
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button52.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button52.Text = " X   x"
                Button52.BackColor = Color.FromArgb(186, 208, 246)
            Case 57
                blink2 = False
                ' 'Y' (89) gives 57 and restores Button54 with Button25.
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button25.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button25.Text = " Y   y"
                Button25.BackColor = Color.FromArgb(186, 208, 246)
            Case 58
                blink2 = False
                ' 'Z' (90) gives 58. It is the last uppercase branch and restores Button43 with
                ' Button53.
                Button43.BackColor = Color.FromArgb(186, 208, 246)
                Button53.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button53.Text = " Z    z"
                Button53.BackColor = Color.FromArgb(186, 208, 246)
            ' '?' (63) gives 31, '>' (62) gives 30 and '<' (60) gives 28. All restore Button54.
            Case 31
                ' '?' (63) minus 32 gives 31. Button44 is the same key that '/' restores in Case
                ' 15.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button44.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button44.Text = "  ?     /"
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            ' '>' (62) gives 30 and shares Button45 with '.'.
            Case 30
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button45.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button45.Text = "  >    ."
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            ' '<' (60) gives 28 and shares Button46 with ','.
            Case 28
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button46.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button46.Text = "  <    ,"
                Button46.BackColor = Color.FromArgb(186, 208, 246)
            ' Unshifted '/' (47) gives 15, '.' (46) gives 14 and ',' (44) gives 12. These share
            ' keys with the three shifted cases above but leave Shift alone.
            Case 15
                ' '/' (47) gives 15 and leaves both Shift buttons unchanged.
                blink2 = False
                Button44.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button44.Text = "  ?     /"
                Button44.BackColor = Color.FromArgb(186, 208, 246)
            Case 14
                blink2 = False
                Button45.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button45.Text = "  >    ."
                Button45.BackColor = Color.FromArgb(186, 208, 246)
            Case 12
                blink2 = False
                Button46.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button46.Text = "  <    ,"
                Button46.BackColor = Color.FromArgb(186, 208, 246)
            ' The apostrophe (39) gives 7 and needs no Shift. The double quote (34) gives 2 and
            ' restores Button54.
            Case 7
                ' The apostrophe and the double quote both reset Button35 with the same caption.
                ' Only the quote also restores Button54.
                blink2 = False
                Button35.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                ' A doubled quote inside a Visual Basic string literal stands for one quote
                ' character in the caption.
                Button35.Text = "  ""     '"
                Button35.BackColor = Color.FromArgb(186, 208, 246)
            Case 2
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button35.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button35.Text = "  ""     '"
                Button35.BackColor = Color.FromArgb(186, 208, 246)
            ' ':' (58) gives 26 and needs Shift. ';' (59) gives 27 and does not.
            Case 26
                ' ':' (58) minus 32 gives 26. Button32 is restored together with Button54.
                blink2 = False
                Button54.BackColor = Color.FromArgb(186, 208, 246)
                Button32.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button32.Text = "  :    ;"
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            ' ';' (59) gives 27 and restores only Button32.
            Case 27
                blink2 = False
                Button32.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button32.Text = "  :    ;"
                Button32.BackColor = Color.FromArgb(186, 208, 246)
            ' '-' (45) gives 13.
            Case 13
                ' '-' (45) gives 13. Button6 is the same key '_' restores in Case 63 with
                ' Button54.
                blink2 = False
                Button6.Font = New Font("Kruti Dev 011", 13, FontStyle.Bold)
                Button6.Text = " _   -"
                Button6.BackColor = Color.FromArgb(186, 208, 246)
            ' Values of 96 and above come from characters outside ASCII. Asc reports these through
            ' the system's ANSI code page, so which typed character reaches each case depends on
            ' that code page. For example, 138 means Asc returned 170. These branches only clear
            ' the Label17 hint and reset Button58. They restore no key caption and leave blink2
            ' unchanged.
            Case 138
                ' In these branches Label17 is emptied and Button58 returns to the resting blue.
                ' No letter key, caption or font is touched.
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 129 means Asc returned 161 (129 plus 32).
            Case 129
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 131
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 133
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 139
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 150
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 152 means Asc returned 184.
            Case 152
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 156
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 157
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 165
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 172 means Asc returned 204.
            Case 172
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 173
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 174
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 184
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 185
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 189
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 192 means Asc returned 224. 192 to 196 form the only unbroken run above 128.
            Case 192
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 193
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 194
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 195
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 196
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 201
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 211 means Asc returned 243, the highest code this method handles.
            Case 211
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 151, 175, 180, 182 and 190 come after 211 in the listing. Order does not matter
            ' here, as each value is listed once and Select Case matches on value.
            Case 151
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 175
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 180
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 182
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 190
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            ' 99 to 108 mean Asc returned 131 to 140. They get the same hint-clearing treatment as
            ' the cases above.
            Case 99
                ' 99 means Asc returned 131. Codes between 95 and 98, or between 109 and 128,
                ' match no case and change nothing.
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 100
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 101
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 102
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 103
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 104
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 105
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 106
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 107
                Label17.Text = ""
                Button58.BackColor = Color.FromArgb(186, 208, 246)
            Case 108
                Label17.Text = ""
                ' 108 means Asc returned 140, the end of the 131 to 140 run.
                Button58.BackColor = Color.FromArgb(186, 208, 246)
        End Select
        ' The value is always 0 and carries no information about which branch ran.
        Return 0
    End Function
End Class
End Namespace

Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Shows how to type the character at index i of RichTextBox1: lights the buttons to press,
    ''' sets the finger images in PictureBox1 and PictureBox2, or for listed characters above the
    ''' printable range shows an Alt code in Label17.
    ''' </summary>
    Private Function highlighter()
        ' The branch chosen below depends only on this one character's code. The characters before
        ' and after it in RichTextBox1 have no effect on what is shown.
        Dim letter As Char
        ' ToCharArray copies the whole text on every call, but only letters(i) is read.
        Dim letters As Char() = RichTextBox1.Text.ToCharArray()
        ' i must be a valid index into RichTextBox1.Text. An empty text or an i at or past the end
        ' throws IndexOutOfRangeException here, before anything on the form changes.
        letter = letters(i)
        ' Asc returns the character's code in the system ANSI code page, so the values reaching
        ' the Alt-code branches depend on that code page. The printable ASCII range 32 to 126 is
        ' the same on any code page.
        Dim charCode As Integer = Asc(letter)
        ' The code is shifted down by 32, so printable ASCII 32 to 126 maps to labels 0 to 94, and
        ' every one of those labels has a branch. A code that matches no label, such as a line
        ' feed (10 gives -22) or an unlisted code above 127, leaves the form exactly as it was;
        ' clearpicture is not called either. Labels are all distinct, so branch order does not
        ' matter. A duplicate label would never run, because the first matching Case wins.
        Select Case charCode - 32
            ' Labels from 99 up are the Alt-code branches for codes 131 and above. Here the code
            ' is 138 + 32 = 170, and the label reads "Alt + 0170".
            Case 138

                ' Each branch calls clearpicture before it sets its own colours and images.
                ' Whatever clearpicture changes is then overwritten by the lines that follow it.
                clearpicture()

                ' Every Alt-code branch lights only Button58, in the same highlight colour,
                ' Color.FromArgb(130, 244, 107), used for every key in this method.
                Button58.BackColor = Color.FromArgb(130, 244, 107)
                ' The label shows the unshifted charCode with a literal "0" in front. In these
                ' branches charCode is always at least 131, so the result is always a four-digit
                ' code: label 99 gives "Alt + 0131" and label 211 gives "Alt + 0243".
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 129 is code 161, so the label reads "Alt + 0161". No label lies between 108
            ' and 129, so codes 141 to 160 reach no branch and leave the form as it was.
            Case 129

                ' The Alt-code branches assign neither PictureBox1 nor PictureBox2, so after one
                ' of them the two picture boxes show whatever clearpicture leaves in them.
                clearpicture()

                ' The three-argument Color.FromArgb sets alpha to 255, so the highlight is fully
                ' opaque. The same red, green and blue values are written out in every branch, so
                ' a new highlight colour has to be changed at each of them.
                Button58.BackColor = Color.FromArgb(130, 244, 107)
                ' Label17 is assigned only in the Alt-code branches; the key branches further down
                ' never write to it. The & operator turns charCode into its plain decimal digits,
                ' so code 161 ends the text with "0161".
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 131 is code 163, giving "Alt + 0163".
            Case 131

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 133 is code 165, giving "Alt + 0165".
            Case 133

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 139 is code 171. Together with label 138 it covers the adjacent codes 170 and
            ' 171.
            Case 139

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 150 is code 182. Labels 150, 151 and 152 cover codes 182 to 184, even though
            ' 151 is placed further down.
            Case 150

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 152 is code 184, giving "Alt + 0184".
            Case 152

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 156 is code 188. Label 157 below makes it a pair, codes 188 and 189.
            Case 156

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 157

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 165 is code 197, giving "Alt + 0197".
            Case 165

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Labels 172 to 175 form a run, codes 204 to 207. Label 175 is placed further down
            ' among the later labels.
            Case 172

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 173

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            Case 174

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 184 is code 216, and label 185 below it is code 217.
            Case 184

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            Case 185

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 189 is code 221; label 190 (code 222) is placed further down.
            Case 189

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Labels 192 to 196 form an unbroken run, codes 224 to 228, each with the same body.
            Case 192

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 193

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            Case 194

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 195

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            Case 196

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 201 is code 233, giving "Alt + 0233".
            Case 201

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 211 is code 243, the highest code that has a branch. A character whose code is
            ' above 243 matches nothing and changes nothing on the form.
            Case 211

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 151 is code 183, giving "Alt + 0183".
            Case 151

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 175 is code 207, closing the run that starts at label 172.
            Case 175

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 180 is code 212, and label 182 below it is code 214. Code 213 (label 181) has
            ' no branch.
            Case 180

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            Case 182

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode
            ' Label 190 is code 222, giving "Alt + 0222".
            Case 190

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Labels 99 to 108 cover codes 131 to 140. Their bodies match the other Alt-code
            ' branches, so a new Alt code needs only a new label with the same body.
            Case 99

                ' Label 99 is code 131. Labels 95 to 98, codes 127 to 130, have no branch, so
                ' those codes fall through with the form unchanged.
                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 100 is code 132, giving "Alt + 0132".
            Case 100

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 101

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 102

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 103

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 104 is code 136, giving "Alt + 0136".
            Case 104

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 105

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 106

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            Case 107

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Label 108 is code 140, the top of this run. The next label with a branch is 129.
            Case 108

                clearpicture()

                Button58.BackColor = Color.FromArgb(130, 244, 107)
                Label17.Text = "To type this character press Alt + 0" & charCode

            ' Labels 91 and 59 (codes 123 and 91) light the same key, Button19. Label 91 also
            ' lights Button54 and shows left5 in PictureBox1 instead of cs1. The pairs 93/61
            ' (Button18) and 92/60 (Button17) follow the same pattern.
            Case 91

                ' Label 91 is code 123.
                clearpicture()

                ' In every key branch, images whose names start with left, plus cs1, are only ever
                ' put in PictureBox1. Images starting with right, plus cs2, only go to
                ' PictureBox2. A new branch should keep that split so each box shows an image from
                ' its own set.
                PictureBox2.Image = My.Resources.right5
                ' Every two-key branch follows one rule. When the key's finger image goes to
                ' PictureBox2, Button54 is lit and PictureBox1 gets left5. When it goes to
                ' PictureBox1, Button43 is lit and PictureBox2 gets right5. Here the key image
                ' right5 is in PictureBox2, so Button54 is lit.
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 59 is code 91.
            Case 59

                clearpicture()

                PictureBox2.Image = My.Resources.right5
                Button19.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 93 is code 125.
            Case 93
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 61 is code 93.
            Case 61
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button18.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 92 is code 124.
            Case 92
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' Label 60 is code 92.
            Case 60
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button17.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' Labels 16 to 25 are codes 48 to 57. Each lights a single key with one finger image
            ' and puts cs1 or cs2 on the other picture box.
            Case 16
                ' Label 16 is code 48 and puts right5 in PictureBox2. Labels 17 to 21 (codes 49 to
                ' 53) put their key images in PictureBox1, and labels 22 to 25 (codes 54 to 57)
                ' put them in PictureBox2.
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 17 is code 49. Labels 17 to 20 step PictureBox1 through left5, left4, left3
            ' and left2, and label 21 repeats left2 with Button10.
            Case 17
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 18
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 19
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 20
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 21
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' Labels 22 and 23 (codes 54 and 55) both use right2, with Button2 and Button7. Labels
            ' 24 and 25 move on to right3 and right4.
            Case 22
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 23
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            Case 24
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 25
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' Label 64 is code 96. Its partner is label 94, code 126, which lights the same
            ' Button1. These two labels differ by 30 rather than the 32 of the letter pairs.
            Case 64

                clearpicture()

                PictureBox1.Image = My.Resources.left5
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' Label 94 is code 126, the highest printable ASCII code. The labels above it are
            ' Alt-code branches only.
            Case 94
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button1.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' Labels 1 and 17 (codes 33 and 49) light the same key, Button14. Label 1 also lights
            ' Button43 and shows right5 in PictureBox2 instead of cs2. The same pairing holds for
            ' 32/18, 3/19, 4/20 and 5/21.
            Case 1
                ' Label 1 is code 33.
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button14.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            ' Label 32 is code 64.
            Case 32
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button13.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            ' Label 3 is code 35.
            Case 3

                clearpicture()

                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button12.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            ' Label 4 is code 36, and label 5 below it is code 37. Both use left2, matching labels
            ' 20 and 21.
            Case 4

                clearpicture()

                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button11.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 5

                clearpicture()

                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button10.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            ' Label 62 (code 94) lights Button2, the key label 22 lights alone, and adds Button54
            ' with left5. The same pattern holds for 6/23, 10/24, 8/25, 9/16 and 11/29.
            Case 62
                ' Label 62 is code 94.
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button2.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' Label 6 is code 38.
            Case 6
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button7.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 10 is code 42 and uses right3, like label 24 (code 56).
            Case 10
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button4.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5
            ' Label 8 is code 40 and uses right4, like label 25 (code 57).
            Case 8
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button3.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 9 is code 41. Its right5 with Button9 matches label 16 (code 48).
            Case 9
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button9.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 11 is code 43.
            Case 11
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 29 is code 61, the one-key partner of label 11.
            Case 29
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button5.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Labels 65 to 90 are codes 97 to 122. For each one, the label 32 lower (codes 65 to
            ' 90) lights the same key plus Button43 or Button54. Example: label 65 lights
            ' Button29, and label 33 lights Button29 with Button43.
            Case 65
                ' Label 65 is code 97, and its left5 image is the same one label 33 (code 65)
                ' uses.
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' Label 66 is code 98.
            Case 66
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 67
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 68
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 69
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 70
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 71
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' Label 72 is code 104, the first letter branch whose key image goes to PictureBox2.
            ' Its partner, label 40, therefore lights Button54 rather than Button43.
            Case 72
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 73
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 74
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 75
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 76 is code 108, with right4 and Button33.
            Case 76
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 77
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 78
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 79
                clearpicture()
                PictureBox2.Image = My.Resources.right4
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 80 is code 112. It is the only branch among labels 65 to 90 that uses right5.
            Case 80
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 81 is code 113.
            Case 81
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 82
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 83
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 84
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            Case 85
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            Case 86
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            Case 87
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2
            ' Label 88 is code 120. Button52 is set after the images rather than between them,
            ' which changes nothing, because the three statements touch separate controls.
            Case 88
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                PictureBox2.Image = My.Resources.cs2
                Button52.BackColor = Color.FromArgb(130, 244, 107)
            Case 89
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 90 is code 122, the last of the run that starts at label 65.
            Case 90
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' Label 0 is code 32. It is the only branch that uses the left1 image, lighting
            ' Button55.
            Case 0
                ' Label 0 is code 32, the lowest code that has a branch.
                clearpicture()
                PictureBox1.Image = My.Resources.left1
                ' No other branch lights Button55.
                Button55.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.cs2

            ' In the labels 33 to 58, the extra button is Button43 when the key's finger image is
            ' in PictureBox1, and Button54 when it is in PictureBox2. Keep each body in step with
            ' its partner 32 higher when changing a key or image.
            Case 33
                ' Label 33 is code 65.
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button29.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 34
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button49.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 35
                clearpicture()
                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button51.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 36

                clearpicture()

                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button31.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 37

                clearpicture()

                PictureBox1.Image = My.Resources.left3
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button28.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 38

                clearpicture()

                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button41.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 39

                clearpicture()

                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button37.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            ' Label 40 is code 72, the first of the shifted run whose key image is in PictureBox2.
            ' Button54 and left5 therefore take the place of Button43 and right5.
            Case 40
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button34.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 41
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button20.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 42

                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button30.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 43
                clearpicture()
                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button40.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 44

                clearpicture()

                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button33.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 45

                clearpicture()

                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button47.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 46

                clearpicture()

                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button48.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 47

                clearpicture()

                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button22.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 48
                clearpicture()
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button21.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 49 is code 81. It is back to a PictureBox1 key, so Button43 and right5 return.
            Case 49
                clearpicture()
                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button16.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 50
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button27.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 51
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button39.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5
            Case 52
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button26.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5


            ' Label 53 is code 85.
            Case 53
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button23.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            Case 54
                clearpicture()
                PictureBox1.Image = My.Resources.left2
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button50.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 55
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button24.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 56
                clearpicture()
                PictureBox1.Image = My.Resources.left4
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button52.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            Case 57
                clearpicture()
                PictureBox2.Image = My.Resources.right2
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button25.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 58 is code 90, the last of the run that starts at label 33.
            Case 58

                clearpicture()

                PictureBox1.Image = My.Resources.left5
                Button43.BackColor = Color.FromArgb(130, 244, 107)
                Button53.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox2.Image = My.Resources.right5

            ' Labels 31, 30 and 28 (codes 63, 62, 60) light the keys that labels 15, 14 and 12
            ' (codes 47, 46, 44) light alone, with Button54 and left5 added.
            Case 31

                ' Label 31 is code 63. Its right5 is the same image label 15 (code 47) uses for
                ' Button44.
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 30 is code 62, with right4 as in label 14 (code 46).
            Case 30

                PictureBox2.Image = My.Resources.right4
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 28 is code 60, with right3 as in label 12 (code 44).
            Case 28

                PictureBox2.Image = My.Resources.right3
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.left5

            ' Label 15 is code 47. Single-key branches put cs1 in PictureBox1 whenever the key
            ' image is in PictureBox2; the two-key version puts left5 there instead.
            Case 15
                PictureBox2.Image = My.Resources.right5
                Button44.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 14 is code 46.
            Case 14

                PictureBox2.Image = My.Resources.right4
                Button45.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 12 is code 44.
            Case 12

                PictureBox2.Image = My.Resources.right3
                Button46.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' Label 7 is code 39, the one-key partner of label 2.
            Case 7
                PictureBox2.Image = My.Resources.right5
                Button35.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1
            ' Labels 2 and 7 (codes 34, 39) share Button35, label 26 shares Button32 with label 27
            ' (codes 58, 59), and label 63 shares Button6 with label 13 (codes 95, 45). In each
            ' pair, the first label also lights Button54 and shows left5.
            Case 2
                ' Label 2 is code 34.
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button35.BackColor = Color.FromArgb(130, 244, 107)

                PictureBox1.Image = My.Resources.left5

            ' Label 26 is code 58.
            Case 26
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button32.BackColor = Color.FromArgb(130, 244, 107)

                PictureBox1.Image = My.Resources.left5
            ' Label 27 is code 59.
            Case 27
                PictureBox2.Image = My.Resources.right5
                Button32.BackColor = Color.FromArgb(130, 244, 107)

                PictureBox1.Image = My.Resources.cs1
            ' Label 13 is code 45.
            Case 13
                PictureBox2.Image = My.Resources.right5
                Button6.BackColor = Color.FromArgb(130, 244, 107)
                PictureBox1.Image = My.Resources.cs1

            ' Label 63 is code 95. Like labels 2 and 26, its key image is right5.
            Case 63
                PictureBox2.Image = My.Resources.right5
                Button54.BackColor = Color.FromArgb(130, 244, 107)
                Button6.BackColor = Color.FromArgb(130, 244, 107)

                PictureBox1.Image = My.Resources.left5
        End Select

        ' Declared without a return type, so the result is an Object. It is always 0 whether or
        ' not a branch matched, so callers cannot tell from it what was shown.
        Return 0
    End Function

End Class
End Namespace

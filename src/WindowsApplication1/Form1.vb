' Shows a five-page typing introduction in Panel1 and a tab control of lesson links that open
' other forms. Next (Button2) and Previous (Button1) only change the page index `slider` and start
' Timer1. The next tick keeps `slider` within 0 to 4, rebuilds Panel1 through one page builder,
' and stops the timer. Each builder first calls clearPanel, so only one page's controls and fonts
' exist at a time. Every lesson link hides TabControl1 and shows Form2 or Form7 as an MDI child of
' Form3, passing the link's control name in that form's TextBox1.
Namespace WindowsApplication1
Public Class Form1
    ''' <summary>
    ''' Index of the introduction page on screen: 0 basic tips, 1 finger position, 2 pressing
    ''' buttons, 3 learning tips, 4 ready to start. The buttons can move it to -1 or 5 for a moment,
    ''' and Timer1_Tick pulls it back into 0 to 4 before rendering.
    ''' </summary>
    Dim slider As Integer = 0
    ''' <summary>
    ''' One delegate instance serves every AddHandler and RemoveHandler for calltab on
    ''' Button2.Click. VB's relaxed delegate conversion lets the parameterless calltab be wrapped as
    ''' an EventHandler.
    ''' </summary>
    Private calltabHandler As EventHandler = AddressOf calltab

    ''' <summary>
    ''' Empties Panel1 and disposes what the page builders created: each control, any PictureBox
    ''' image, and the label fonts made with New Font. It always takes index 0 because Remove shifts
    ''' the remaining controls down, and the loop ends when the count reaches 0.
    ''' </summary>
    Private Sub clearPanel()
        Do While Panel1.Controls.Count > 0
            Dim c As Control = Panel1.Controls(0)
            ' The font is read while c is still inside Panel1. A label that never got its own font
            ' then still reports Panel1.Font through the ambient font, and the test at the end of
            ' the loop skips it.
            Dim f As Font = c.Font
            Dim pb As PictureBox = TryCast(c, PictureBox)
            Panel1.Controls.Remove(c)
            ' Page images are loaded anew on every rebuild, so each one is released here rather
            ' than left for the garbage collector.
            If pb IsNot Nothing AndAlso pb.Image IsNot Nothing Then pb.Image.Dispose()
            c.Dispose()
            ' Only a label's own font is disposed. The panel's font is shared and must stay usable
            ' for the next page.
            If TypeOf c Is Label AndAlso f IsNot Panel1.Font Then f.Dispose()
        Loop
    End Sub

    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub TabPage2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Lesson links all work the same way. Each hides the tab control, makes the Form2 default
    ''' instance an MDI child of Form3, writes its own control Name into Form2.TextBox1, and shows
    ''' it.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _1the_home_row_keys.LinkClicked
        TabControl1.Hide()

        Form2.MdiParent = Form3
        ' Form2 receives the designer name of the link, such as "_1the_home_row_keys", not its
        ' visible text. Renaming the control therefore changes what Form2 gets.
        Form2.TextBox1.Text = _1the_home_row_keys.Name

        ' Form2 is the default instance, so a second link click reuses the same form and only
        ' replaces TextBox1.Text before Show.
        Form2.Show()

    End Sub
  
    ''' <summary>
    ''' Same pattern as the home-row link; only the Name handed to Form2 differs.
    ''' </summary>
    Private Sub _2the_top_row_keys_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _2the_top_row_keys.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3
        Form2.TextBox1.Text = _2the_top_row_keys.Name

        Form2.Show()

    End Sub

    Private Sub _3the_bottom_row_key_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _3the_bottom_row_key.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3
        Form2.TextBox1.Text = _3the_bottom_row_key.Name

        Form2.Show()

    End Sub

    Private Sub _4home_row_and_beyond_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _4home_row_and_beyond.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _4home_row_and_beyond.Name

        Form2.Show()


    End Sub

    Private Sub _5venturing_out_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _5venturing_out.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _5venturing_out.Name
        Form2.Show()


    End Sub

    Private Sub _6easy_home__row_words_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _6easy_home__row_words.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _6easy_home__row_words.Name
        Form2.Show()


    End Sub

    Private Sub _7easy_top_row_words_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _7easy_top_row_words.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _7easy_top_row_words.Name
        Form2.Show()

    End Sub

    Private Sub _8easy_bottom_row_words_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _8easy_bottom_row_words.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _8easy_bottom_row_words.Name
        Form2.Show()


    End Sub

    Private Sub _9begineer_wrap_up_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _9begineer_wrap_up.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _9begineer_wrap_up.Name
        Form2.Show()


    End Sub

    ''' <summary>
    ''' This second run of numbered links, restarting at 1, follows the same Form2 pattern with its
    ''' own control names.
    ''' </summary>
    Private Sub _1alphabet_soup_A_M__LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _1alphabet_soup_A_M_.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _1alphabet_soup_A_M_.Name
        Form2.Show()


    End Sub

    Private Sub _2alphabet_soup_N_Z__LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _2alphabet_soup_N_Z_.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _2alphabet_soup_N_Z_.Name
        Form2.Show()


    End Sub

    Private Sub _3learn_to_burst_a_capital_letter_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _3learn_to_burst_a_capital_letter.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _3learn_to_burst_a_capital_letter.Name
        Form2.Show()


    End Sub

    Private Sub _4learn_to_burst_capital_word_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _4learn_to_burst_capital_word.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _4learn_to_burst_capital_word.Name
        Form2.Show()


    End Sub

    Private Sub _5basic_punctuation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _5basic_punctuation.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _5basic_punctuation.Name
        Form2.Show()


    End Sub

    Private Sub _6most_common_english_word_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _6most_common_english_word.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3
        Form2.TextBox1.Text = _6most_common_english_word.Name
        Form2.Show()


    End Sub

    Private Sub _7numbers_letters_numbers_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _7numbers_letters_numbers.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _7numbers_letters_numbers.Name
        Form2.Show()


    End Sub

    Private Sub _8speed_drills_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _8speed_drills.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _8speed_drills.Name
        Form2.Show()


    End Sub

    Private Sub _9intermediate_wrap_up_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _9intermediate_wrap_up.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _9intermediate_wrap_up.Name
        Form2.Show()


    End Sub

    ''' <summary>
    ''' A third numbered run of links, again opening Form2 with the link's Name.
    ''' </summary>
    Private Sub _1keyboard_quaderents_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _1keyboard_quaderents.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _1keyboard_quaderents.Name
        Form2.Show()


    End Sub

    Private Sub _2skil_builder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _2skil_builder.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _2skil_builder.Name
        Form2.Show()


    End Sub

    Private Sub _3symbol_and_advance_punctuation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _3symbol_and_advance_punctuation.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _3symbol_and_advance_punctuation.Name
        Form2.Show()


    End Sub

    Private Sub _4accuracy_drills_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _4accuracy_drills.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _4accuracy_drills.Name
        Form2.Show()


    End Sub

    Private Sub _5advance_wrap_up_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _5advance_wrap_up.LinkClicked
        TabControl1.Hide()
        Form2.MdiParent = Form3

        Form2.TextBox1.Text = _5advance_wrap_up.Name
        Form2.Show()

    End Sub

    ''' <summary>
    ''' Links in this group open Form7 instead of Form2, but pass the name the same way through
    ''' Form7.TextBox1.
    ''' </summary>
    Private Sub _1The_Californians_Tale_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _1The_Californians_Tale.LinkClicked
        TabControl1.Hide()
        Form7.MdiParent = Form3

        Form7.TextBox1.Text = _1The_Californians_Tale.Name
        Form7.Show()


    End Sub

    Private Sub _2The_Childs_Story_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _2The_Childs_Story.LinkClicked
        TabControl1.Hide()
        Form7.MdiParent = Form3

        Form7.TextBox1.Text = _2The_Childs_Story.Name
        Form7.Show()


    End Sub

    Private Sub _3Babes_in_the_Jungle_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _3Babes_in_the_Jungle.LinkClicked
        TabControl1.Hide()
        Form7.MdiParent = Form3

        Form7.TextBox1.Text = _3Babes_in_the_Jungle.Name
        Form7.Show()


    End Sub

    Private Sub _4The_Devil_in_the_Belfry_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _4The_Devil_in_the_Belfry.LinkClicked
        TabControl1.Hide()
        Form7.MdiParent = Form3

        Form7.TextBox1.Text = _4The_Devil_in_the_Belfry.Name
        Form7.Show()


    End Sub

    Private Sub _5Romeo___Juliet_Act_1__Scene_1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _5Romeo___Juliet_Act_1__Scene_1.LinkClicked
        TabControl1.Hide()
        Form7.MdiParent = Form3

        Form7.TextBox1.Text = _5Romeo___Juliet_Act_1__Scene_1.Name
        Form7.Show()


    End Sub
    ''' <summary>
    ''' Matches the signature of Image.GetThumbnailImageAbort; returning False means a thumbnail
    ''' request is never cancelled.
    ''' </summary>
    Public Function ThumbnailCallback() As Boolean
        Return False
    End Function

    'My Functions

    Private Sub fingerPosition()

        ' Page 1. It shows two 13-point numbered labels around a keyboard picture, and the second
        ' label sits at y 390, below the image.
        clearPanel()

        Dim label1 As New Label
        Dim label2 As New Label
        Dim fonts As FontFamily
        label1.Name = "label1"
        ' The family comes from the label's default font. The new 13-point font belongs to the
        ' label and is disposed by clearPanel on the next rebuild.
        fonts = label1.Font.FontFamily
        label1.Font = New System.Drawing.Font(fonts, 13)
        label1.Text = "1. Put your fingers on the KeyBoard as shown in the figure. "
        label1.AutoSize = True
        label1.Location = New Point(40, 33)
        Panel1.Controls.Add(label1)


        label2.Font = New System.Drawing.Font(fonts, 13)
        ' vbCrLf splits the text into two lines, and with AutoSize the label grows to fit both.
        ' Here & and + both act as string concatenation.
        label2.Text = "2. In this basic position your finger  rest on the middle row of the keyboard also called the home row. The home row is the" & vbCrLf + " base from which all other keys can be reaches. "


        label2.AutoSize = True
        label2.BringToFront()
        label2.Location = New Point(40, 390)
        Panel1.Controls.Add(label2)

        Dim PictureBox1 As New PictureBox()
        PictureBox1.Name = "PictureBox1 "
        ' The image is disposed in clearPanel when the page is replaced.
        PictureBox1.Image = My.Resources.fingerposition
        PictureBox1.AutoSize = True
        ' AutoSize makes the PictureBox take the image's own size, so the label layout assumes a
        ' fixed picture height.
        PictureBox1.Location = New Point(40, 55)
        Panel1.Controls.Add(PictureBox1)

    End Sub

    Private Sub pressingButtons()

        ' Page 2 has one two-line label and the finger-hint picture, placed at y 75 so it clears
        ' the taller label.
        clearPanel()

        Dim label1 As New Label
        Dim fonts As FontFamily
        label1.Name = "label1"
        fonts = label1.Font.FontFamily
        label1.Font = New System.Drawing.Font(fonts, 13)
        label1.Text = "2. When you start the test the fingers will show you which button should be pressed by the corresponding " & vbCrLf + "finger. As shown in the figure."
        label1.AutoSize = True
        label1.Location = New Point(40, 33)
        Panel1.Controls.Add(label1)

        Dim PictureBox1 As New PictureBox()
        PictureBox1.Name = "PictureBox1 "
        PictureBox1.Image = My.Resources.nextfinger
        PictureBox1.AutoSize = True
        PictureBox1.Location = New Point(40, 75)
        Panel1.Controls.Add(PictureBox1)

    End Sub

    Private Sub learningTips()

        ' Page 3 alternates bold 12-point headings with regular 12-point bodies at fixed y
        ' positions. All controls are added only after they are fully set up.
        clearPanel()


        Dim label1 As New Label
        Dim label2 As New Label
        Dim label3 As New Label
        Dim label4 As New Label
        Dim label5 As New Label
        Dim label6 As New Label

        Dim fonts1 As FontFamily
        Dim fonts2 As FontFamily
        Dim fonts3 As FontFamily


        label1.Text = "Keep your eyes on the monitor"
        fonts3 = label1.Font.FontFamily
        label1.Font = New System.Drawing.Font(fonts3, 12, FontStyle.Bold)
        label1.AutoSize = True
        label1.Location = New Point(40, 55)

        label2.Text = "you will learn the key positions faster if you don't peek at the keyboard when training . If you can't remember " & vbCrLf + "when a key is located ,check the keyboard picture on the screen to find it ."
        label2.AutoSize = True
        label2.Font = New System.Drawing.Font(fonts3, 12)
        label2.Location = New Point(40, 77)

        label3.Text = "Keep wrists up"
        ' label1 already holds its bold font here, but FontFamily is the same, so the heading and
        ' body fonts share one family.
        fonts1 = label1.Font.FontFamily

        label3.Font = New System.Drawing.Font(fonts1, 12, FontStyle.Bold)
        label3.AutoSize = True
        label3.Location = New Point(40, 119)

        ' Four explicit lines; the next heading at y 230 leaves room for them below y 150.
        label4.Text = "Keep your wrists up and straight when typing resting your wrists on the wrists rest or the desk will create an " & vbCrLf + "uncomfortable angle making it more difficult to move your fingers. " & vbCrLf + "This causes errors and slows you down . Holding your wrists too high has the same effect increasing the" & vbCrLf + " tension in the shoulders "
        label4.AutoSize = True
        label4.Font = New System.Drawing.Font(fonts3, 12)
        label4.Location = New Point(40, 150)

        label5.Text = "Focus on Accuracy"
        label5.Font = New System.Drawing.Font(label5.Font, FontStyle.Bold)
        fonts2 = label1.Font.FontFamily
        ' The font set on this line is the one label5 keeps, and clearPanel later disposes it.
        label5.Font = New System.Drawing.Font(fonts2, 12, FontStyle.Bold)
        label5.AutoSize = True
        label5.Location = New Point(40, 230)

        label6.Text = "We believe that good accuracy is the building block of fluent typing . This is why you'll have an accuracy target throughout the course." & vbCrLf + " Your speed will develop over time as you continue to train and start using your typing skills on a daily basis. "
        label6.AutoSize = True
        label6.Font = New System.Drawing.Font(fonts3, 12)
        label6.Location = New Point(40, 260)

        Panel1.Controls.Add(label1)
        Panel1.Controls.Add(label2)
        Panel1.Controls.Add(label3)
        Panel1.Controls.Add(label4)
        Panel1.Controls.Add(label5)
        Panel1.Controls.Add(label6)

        Dim PictureBox1 As New PictureBox()


    End Sub

    Private Sub readytoStart()
        ' Page 4 is the last page. Besides its six labels, it sets up Button2 to leave the
        ' introduction.
        clearPanel()
        Dim label1 As New Label
        Dim fonts1, fonts2, fonts3 As FontFamily
        Dim label2 As New Label
        Dim label3 As New Label
        Dim label4 As New Label
        Dim label5 As New Label
        Dim label6 As New Label


        ' fonts1 is reused for every regular-weight label on this page, and fonts2 and fonts3 are
        ' used only for the two bold headings.
        fonts1 = label1.Font.FontFamily
        label1.Font = New System.Drawing.Font(fonts1, 12)
        label1.Text = "Just a few more tips before moving on to the first beginner course."
        label1.AutoSize = True
        label1.Location = New Point(40, 60)


        label2.Text = "Relaxed Posture"
        label2.AutoSize = True
        fonts2 = label2.Font.FontFamily
        label2.Font = New System.Drawing.Font(fonts2, 12, FontStyle.Bold)
        label2.AutoSize = True
        label2.Location = New Point(40, 90)


        label3.Text = "Sit up straight elbows close to the body. Try to keep shoulders ,arms and hands relaxed to avoid " & vbCrLf + "tension on discomfort."
        label3.AutoSize = True
        label3.Font = New System.Drawing.Font(fonts1, 12)
        label3.Location = New Point(40, 120)


        label4.Text = "Taking Breaks"
        label4.AutoSize = True
        fonts3 = label4.Font.FontFamily
        label4.Font = New System.Drawing.Font(fonts3, 12, FontStyle.Bold)
        label4.Location = New Point(40, 170)


        label5.Text = "Take breaks between exercise to release tension and regain your concentration. Don't overdo training we " & vbCrLf + "recommend doing only a maximum of two lessions a day."
        label5.AutoSize = True
        label5.Font = New System.Drawing.Font(fonts1, 12)
        label5.Location = New Point(40, 195)

        label6.Text = "We hope you enjoy learning to touch type with this typing tutor."
        label6.AutoSize = True
        label6.Font = New System.Drawing.Font(fonts1, 12)
        label6.Location = New Point(40, 250)


        ' Keeps Button2 above the panel's contents so it stays clickable.
        Button2.BringToFront()
        ' Only on the last page does Next take on a second job. calltab is attached to
        ' Button2.Click alongside Button2_Click, so until Previous is clicked a Next click also
        ' selects the Beginner Course tab.
        If slider = 4 Then
            ' The Start label is reset to "Next" only by Button1_Click.
            Button2.Text = "Start"
            ' RemoveHandler first keeps calltab attached at most once. For example, Next on page 4
            ' makes slider 5, the tick clamps it back to 4 and calls readytoStart again; without
            ' this pair calltab would be added a second time and run twice per click.
            RemoveHandler Button2.Click, calltabHandler
            AddHandler Button2.Click, calltabHandler

        End If

        Panel1.Controls.Add(label1)
        Panel1.Controls.Add(label2)
        Panel1.Controls.Add(label3)
        Panel1.Controls.Add(label4)
        Panel1.Controls.Add(label5)
        Panel1.Controls.Add(label6)


    End Sub

    ''' <summary>
    ''' Leaves the introduction by selecting the lession1 tab in TabControl1.
    ''' </summary>
    Private Sub calltab()

        Me.TabControl1.SelectedTab = Me.lession1
    End Sub

    Private Sub basicsTips()
        ' Page 0, shown first. It has a title at x 100, text at x 120, and a numbered list at x
        ' 140, all in 13-point fonts that clearPanel disposes later.
        clearPanel()

        Dim label1 As New Label
        Dim label2 As New Label
        Dim label3 As New Label
        Dim label4 As New Label
        Dim label5 As New Label
        Dim label6 As New Label
        Dim label7 As New Label
        Dim label8 As New Label
        Dim fonts As FontFamily

        fonts = label1.Font.FontFamily
        label1.Font = New System.Drawing.Font(fonts, 13)
        label1.Location = New Point(100, 33)
        label1.AutoSize = True
        label1.Text = "1. Basic Tips For Touch Typing"

        label2.Location = New Point(120, 53)
        label2.AutoSize = True
        label2.Font = New System.Drawing.Font(fonts, 13)
        ' Two lines through vbCrLf; label3 at y 94 starts below them.
        label2.Text = "Touch typing is a technique for typing quicker and more accurately eith all ten fingers without " & vbCrLf + "ever having to look at the keyboard."

        label3.Location = New Point(120, 94)
        label3.AutoSize = True
        label3.Font = New System.Drawing.Font(fonts, 13)

        label3.Text = "After completing the typing course  you will know how to:-"


        label4.Location = New Point(140, 114)
        label4.AutoSize = True
        label4.Font = New System.Drawing.Font(fonts, 13)
        label4.Text = "1. Type faster with all ten fingers ."


        label5.Location = New Point(140, 132)
        label5.AutoSize = True
        label5.Font = New System.Drawing.Font(fonts, 13)
        label5.Text = "2. Type without errors."

        label6.Location = New Point(140, 152)
        label6.AutoSize = True
        label6.Font = New System.Drawing.Font(fonts, 13)
        label6.Text = "3. Type without looking at the keyboard."

        label7.Location = New Point(140, 171)
        label7.AutoSize = True
        label7.Font = New System.Drawing.Font(fonts, 13)
        label7.Text = "4. Improve your computing habits for better  ergonomics."


        label8.Location = New Point(100, 190)
        label8.AutoSize = True
        label8.Font = New System.Drawing.Font(fonts, 13)
        ' Two lines again, placed last at y 190, under the four list items.
        label8.Text = "This mean you will be able to type your documents and emails much faster  with  fewer" & vbCrLf + " errors-- saving you lots of time and  making typing much more enjoyble"


        Panel1.Controls.Add(label1)
        Panel1.Controls.Add(label2)
        Panel1.Controls.Add(label3)
        Panel1.Controls.Add(label4)
        Panel1.Controls.Add(label5)
        Panel1.Controls.Add(label6)
        Panel1.Controls.Add(label7)
        Panel1.Controls.Add(label8)

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'My Code
        Me.ControlBox = False
        ' With no control box and no border, Button3 is how this form closes from its own UI.
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        ' Panel1 is filled only from Timer1_Tick, so starting the timer here makes the first tick
        ' render page 0, because slider starts at 0.
        Me.Timer1.Start()
        ' Timer1_Tick repeats these same two numbers after every page build.
        ResizeFormClass.SubResize(Me, 75.7, 68.1)
        Me.Refresh()
        Me.CenterToScreen()
        ' It is centred first and then maximized, so restoring the window brings it back centred.
        Me.WindowState = FormWindowState.Maximized
    End Sub


    ''' <summary>
    ''' Next only moves the index. The page is rebuilt on the next Timer1 tick, not during this
    ''' click. On page 4, calltab is also attached to this event.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' No bound is checked here. Going from 4 to 5 is pulled back to 4 by Timer1_Tick.
        slider = slider + 1
        Me.Timer1.Start()
    End Sub

    ''' <summary>
    ''' Previous steps back and undoes page 4's Start mode by detaching calltab and restoring the
    ''' "Next" text. This runs even when the current page is not page 4.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' At page 0 this gives -1, and Timer1_Tick resets it to 0, which redraws page 0.
        slider = slider - 1
        RemoveHandler Button2.Click, calltabHandler
        Button2.Text = "Next"
        Me.Timer1.Start()
        Button2.BringToFront()
    End Sub

    ''' <summary>
    ''' Clamps the index, rebuilds the matching page and sets the heading in Label1. Every case
    ''' stops the timer, so each Start call leads to exactly one rebuild.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Worked example: with slider at 4, Next gives 5 and Previous from 0 gives -1; this step
        ' turns them into 4 and 0 before the Select Case.
        If slider > 4 Then
            slider = 4
        ElseIf slider < 0 Then
            slider = 0
        End If

        Select Case slider
            Case 0
                Label1.Text = "Basic Tips"
                basicsTips()
                ResizeFormClass.SubResize(Me, 75.7, 68.1)
                Me.Timer1.Stop()

            Case 1

                Label1.Text = "Finger Position"
                fingerPosition()
                ResizeFormClass.SubResize(Me, 75.7, 68.1)

                Me.Timer1.Stop()

            Case 2

                Label1.Text = "Pressing Buttons"
                pressingButtons()
                ResizeFormClass.SubResize(Me, 75.7, 68.1)

                Me.Timer1.Stop()

            Case 3

                Label1.Text = "Learning Tips"
                learningTips()
                ResizeFormClass.SubResize(Me, 75.7, 68.1)

                Me.Timer1.Stop()

            ' A clamped 5 also lands here, so page 4 is rebuilt and readytoStart re-pairs the
            ' calltab handler.
            Case 4

                Label1.Text = "Ready To Start"
                readytoStart()
                ResizeFormClass.SubResize(Me, 75.7, 68.1)

                Me.Timer1.Stop()

        End Select


    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Close shows Button1, Label2 and both radio buttons on the Form3 default instance and then
    ''' closes this form.
    ''' </summary>
    Private Sub Button3_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Form3.Button1.Show()
        Form3.Label2.Show()
        Form3.RadioButton2.Show()
        Form3.RadioButton1.Show()

        ' Closing disposes this form's controls, including the Panel1 contents that clearPanel
        ' would otherwise release.
        Me.Close()

    End Sub
End Class
End Namespace

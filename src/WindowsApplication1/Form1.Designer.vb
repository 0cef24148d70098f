Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Lession4 = New System.Windows.Forms.TabPage()
        Me._5Romeo___Juliet_Act_1__Scene_1 = New System.Windows.Forms.LinkLabel()
        Me._4The_Devil_in_the_Belfry = New System.Windows.Forms.LinkLabel()
        Me._3Babes_in_the_Jungle = New System.Windows.Forms.LinkLabel()
        Me._2The_Childs_Story = New System.Windows.Forms.LinkLabel()
        Me._1The_Californians_Tale = New System.Windows.Forms.LinkLabel()
        Me.Lession3 = New System.Windows.Forms.TabPage()
        Me._5advance_wrap_up = New System.Windows.Forms.LinkLabel()
        Me._4accuracy_drills = New System.Windows.Forms.LinkLabel()
        Me._3symbol_and_advance_punctuation = New System.Windows.Forms.LinkLabel()
        Me._2skil_builder = New System.Windows.Forms.LinkLabel()
        Me._1keyboard_quaderents = New System.Windows.Forms.LinkLabel()
        Me.Lession2 = New System.Windows.Forms.TabPage()
        Me._9intermediate_wrap_up = New System.Windows.Forms.LinkLabel()
        Me._8speed_drills = New System.Windows.Forms.LinkLabel()
        Me._7numbers_letters_numbers = New System.Windows.Forms.LinkLabel()
        Me._6most_common_english_word = New System.Windows.Forms.LinkLabel()
        Me._5basic_punctuation = New System.Windows.Forms.LinkLabel()
        Me._4learn_to_burst_capital_word = New System.Windows.Forms.LinkLabel()
        Me._3learn_to_burst_a_capital_letter = New System.Windows.Forms.LinkLabel()
        Me._2alphabet_soup_N_Z_ = New System.Windows.Forms.LinkLabel()
        Me._1alphabet_soup_A_M_ = New System.Windows.Forms.LinkLabel()
        Me.lession1 = New System.Windows.Forms.TabPage()
        Me._9begineer_wrap_up = New System.Windows.Forms.LinkLabel()
        Me._8easy_bottom_row_words = New System.Windows.Forms.LinkLabel()
        Me._7easy_top_row_words = New System.Windows.Forms.LinkLabel()
        Me._6easy_home__row_words = New System.Windows.Forms.LinkLabel()
        Me._5venturing_out = New System.Windows.Forms.LinkLabel()
        Me._4home_row_and_beyond = New System.Windows.Forms.LinkLabel()
        Me._3the_bottom_row_key = New System.Windows.Forms.LinkLabel()
        Me._2the_top_row_keys = New System.Windows.Forms.LinkLabel()
        Me._1the_home_row_keys = New System.Windows.Forms.LinkLabel()
        Me.lession5 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.lession6 = New System.Windows.Forms.TabPage()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Lession4.SuspendLayout()
        Me.Lession3.SuspendLayout()
        Me.Lession2.SuspendLayout()
        Me.lession1.SuspendLayout()
        Me.lession5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.lession6.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "dot.png")
        '
        'Timer1
        '
        '
        'Lession4
        '
        Me.Lession4.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.Lession4.Controls.Add(Me._5Romeo___Juliet_Act_1__Scene_1)
        Me.Lession4.Controls.Add(Me._4The_Devil_in_the_Belfry)
        Me.Lession4.Controls.Add(Me._3Babes_in_the_Jungle)
        Me.Lession4.Controls.Add(Me._2The_Childs_Story)
        Me.Lession4.Controls.Add(Me._1The_Californians_Tale)
        Me.Lession4.ImageIndex = 0
        Me.Lession4.Location = New System.Drawing.Point(4, 32)
        Me.Lession4.Name = "Lession4"
        Me.Lession4.Padding = New System.Windows.Forms.Padding(3)
        Me.Lession4.Size = New System.Drawing.Size(994, 950)
        Me.Lession4.TabIndex = 3
        Me.Lession4.Text = "Test your typing speed"
        '
        '_5Romeo___Juliet_Act_1__Scene_1
        '
        Me._5Romeo___Juliet_Act_1__Scene_1.AutoSize = True
        Me._5Romeo___Juliet_Act_1__Scene_1.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._5Romeo___Juliet_Act_1__Scene_1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._5Romeo___Juliet_Act_1__Scene_1.LinkColor = System.Drawing.Color.Black
        Me._5Romeo___Juliet_Act_1__Scene_1.Location = New System.Drawing.Point(89, 191)
        Me._5Romeo___Juliet_Act_1__Scene_1.Name = "_5Romeo___Juliet_Act_1__Scene_1"
        Me._5Romeo___Juliet_Act_1__Scene_1.Size = New System.Drawing.Size(360, 26)
        Me._5Romeo___Juliet_Act_1__Scene_1.TabIndex = 4
        Me._5Romeo___Juliet_Act_1__Scene_1.TabStop = True
        Me._5Romeo___Juliet_Act_1__Scene_1.Text = "5. Romeo & Juliet Act 1, Scene 1"
        '
        '_4The_Devil_in_the_Belfry
        '
        Me._4The_Devil_in_the_Belfry.AutoSize = True
        Me._4The_Devil_in_the_Belfry.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._4The_Devil_in_the_Belfry.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._4The_Devil_in_the_Belfry.LinkColor = System.Drawing.Color.Black
        Me._4The_Devil_in_the_Belfry.Location = New System.Drawing.Point(89, 156)
        Me._4The_Devil_in_the_Belfry.Name = "_4The_Devil_in_the_Belfry"
        Me._4The_Devil_in_the_Belfry.Size = New System.Drawing.Size(290, 26)
        Me._4The_Devil_in_the_Belfry.TabIndex = 3
        Me._4The_Devil_in_the_Belfry.TabStop = True
        Me._4The_Devil_in_the_Belfry.Text = "4. The Devil in the Belfry"
        '
        '_3Babes_in_the_Jungle
        '
        Me._3Babes_in_the_Jungle.AutoSize = True
        Me._3Babes_in_the_Jungle.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._3Babes_in_the_Jungle.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._3Babes_in_the_Jungle.LinkColor = System.Drawing.Color.Black
        Me._3Babes_in_the_Jungle.Location = New System.Drawing.Point(89, 121)
        Me._3Babes_in_the_Jungle.Name = "_3Babes_in_the_Jungle"
        Me._3Babes_in_the_Jungle.Size = New System.Drawing.Size(259, 26)
        Me._3Babes_in_the_Jungle.TabIndex = 2
        Me._3Babes_in_the_Jungle.TabStop = True
        Me._3Babes_in_the_Jungle.Text = "3. Babes in the Jungle"
        '
        '_2The_Childs_Story
        '
        Me._2The_Childs_Story.AutoSize = True
        Me._2The_Childs_Story.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._2The_Childs_Story.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._2The_Childs_Story.LinkColor = System.Drawing.Color.Black
        Me._2The_Childs_Story.Location = New System.Drawing.Point(89, 85)
        Me._2The_Childs_Story.Name = "_2The_Childs_Story"
        Me._2The_Childs_Story.Size = New System.Drawing.Size(224, 26)
        Me._2The_Childs_Story.TabIndex = 1
        Me._2The_Childs_Story.TabStop = True
        Me._2The_Childs_Story.Text = "2. The Childs Story"
        '
        '_1The_Californians_Tale
        '
        Me._1The_Californians_Tale.AutoSize = True
        Me._1The_Californians_Tale.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._1The_Californians_Tale.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._1The_Californians_Tale.LinkColor = System.Drawing.Color.Black
        Me._1The_Californians_Tale.Location = New System.Drawing.Point(89, 50)
        Me._1The_Californians_Tale.Name = "_1The_Californians_Tale"
        Me._1The_Californians_Tale.Size = New System.Drawing.Size(273, 26)
        Me._1The_Californians_Tale.TabIndex = 0
        Me._1The_Californians_Tale.TabStop = True
        Me._1The_Californians_Tale.Text = "1. The Californians Tale"
        '
        'Lession3
        '
        Me.Lession3.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.Lession3.Controls.Add(Me._5advance_wrap_up)
        Me.Lession3.Controls.Add(Me._4accuracy_drills)
        Me.Lession3.Controls.Add(Me._3symbol_and_advance_punctuation)
        Me.Lession3.Controls.Add(Me._2skil_builder)
        Me.Lession3.Controls.Add(Me._1keyboard_quaderents)
        Me.Lession3.ImageIndex = 0
        Me.Lession3.Location = New System.Drawing.Point(4, 32)
        Me.Lession3.Name = "Lession3"
        Me.Lession3.Padding = New System.Windows.Forms.Padding(3)
        Me.Lession3.Size = New System.Drawing.Size(994, 950)
        Me.Lession3.TabIndex = 2
        Me.Lession3.Text = "Advance Course"
        '
        '_5advance_wrap_up
        '
        Me._5advance_wrap_up.AutoSize = True
        Me._5advance_wrap_up.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._5advance_wrap_up.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._5advance_wrap_up.LinkColor = System.Drawing.Color.Black
        Me._5advance_wrap_up.Location = New System.Drawing.Point(88, 193)
        Me._5advance_wrap_up.Name = "_5advance_wrap_up"
        Me._5advance_wrap_up.Size = New System.Drawing.Size(239, 26)
        Me._5advance_wrap_up.TabIndex = 4
        Me._5advance_wrap_up.TabStop = True
        Me._5advance_wrap_up.Text = "5. Advance Wrap Up"
        '
        '_4accuracy_drills
        '
        Me._4accuracy_drills.AutoSize = True
        Me._4accuracy_drills.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._4accuracy_drills.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._4accuracy_drills.LinkColor = System.Drawing.Color.Black
        Me._4accuracy_drills.Location = New System.Drawing.Point(89, 157)
        Me._4accuracy_drills.Name = "_4accuracy_drills"
        Me._4accuracy_drills.Size = New System.Drawing.Size(202, 26)
        Me._4accuracy_drills.TabIndex = 3
        Me._4accuracy_drills.TabStop = True
        Me._4accuracy_drills.Text = "4. Accuracy Drills"
        '
        '_3symbol_and_advance_punctuation
        '
        Me._3symbol_and_advance_punctuation.AutoSize = True
        Me._3symbol_and_advance_punctuation.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._3symbol_and_advance_punctuation.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._3symbol_and_advance_punctuation.LinkColor = System.Drawing.Color.Black
        Me._3symbol_and_advance_punctuation.Location = New System.Drawing.Point(88, 122)
        Me._3symbol_and_advance_punctuation.Name = "_3symbol_and_advance_punctuation"
        Me._3symbol_and_advance_punctuation.Size = New System.Drawing.Size(422, 26)
        Me._3symbol_and_advance_punctuation.TabIndex = 2
        Me._3symbol_and_advance_punctuation.TabStop = True
        Me._3symbol_and_advance_punctuation.Text = "3. Symbol And Advance  Punctuation"
        '
        '_2skil_builder
        '
        Me._2skil_builder.AutoSize = True
        Me._2skil_builder.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._2skil_builder.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._2skil_builder.LinkColor = System.Drawing.Color.Black
        Me._2skil_builder.Location = New System.Drawing.Point(88, 87)
        Me._2skil_builder.Name = "_2skil_builder"
        Me._2skil_builder.Size = New System.Drawing.Size(236, 26)
        Me._2skil_builder.TabIndex = 1
        Me._2skil_builder.TabStop = True
        Me._2skil_builder.Text = "2. Skill Builder Drills"
        '
        '_1keyboard_quaderents
        '
        Me._1keyboard_quaderents.AutoSize = True
        Me._1keyboard_quaderents.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._1keyboard_quaderents.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._1keyboard_quaderents.LinkColor = System.Drawing.Color.Black
        Me._1keyboard_quaderents.Location = New System.Drawing.Point(88, 51)
        Me._1keyboard_quaderents.Name = "_1keyboard_quaderents"
        Me._1keyboard_quaderents.Size = New System.Drawing.Size(268, 26)
        Me._1keyboard_quaderents.TabIndex = 0
        Me._1keyboard_quaderents.TabStop = True
        Me._1keyboard_quaderents.Text = "1. Keyboard Quadrants"
        '
        'Lession2
        '
        Me.Lession2.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.Lession2.Controls.Add(Me._9intermediate_wrap_up)
        Me.Lession2.Controls.Add(Me._8speed_drills)
        Me.Lession2.Controls.Add(Me._7numbers_letters_numbers)
        Me.Lession2.Controls.Add(Me._6most_common_english_word)
        Me.Lession2.Controls.Add(Me._5basic_punctuation)
        Me.Lession2.Controls.Add(Me._4learn_to_burst_capital_word)
        Me.Lession2.Controls.Add(Me._3learn_to_burst_a_capital_letter)
        Me.Lession2.Controls.Add(Me._2alphabet_soup_N_Z_)
        Me.Lession2.Controls.Add(Me._1alphabet_soup_A_M_)
        Me.Lession2.ImageIndex = 0
        Me.Lession2.Location = New System.Drawing.Point(4, 32)
        Me.Lession2.Name = "Lession2"
        Me.Lession2.Padding = New System.Windows.Forms.Padding(3)
        Me.Lession2.Size = New System.Drawing.Size(994, 950)
        Me.Lession2.TabIndex = 1
        Me.Lession2.Text = "Intermediate Course"
        '
        '_9intermediate_wrap_up
        '
        Me._9intermediate_wrap_up.AutoSize = True
        Me._9intermediate_wrap_up.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._9intermediate_wrap_up.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._9intermediate_wrap_up.LinkColor = System.Drawing.Color.Black
        Me._9intermediate_wrap_up.Location = New System.Drawing.Point(86, 344)
        Me._9intermediate_wrap_up.Name = "_9intermediate_wrap_up"
        Me._9intermediate_wrap_up.Size = New System.Drawing.Size(290, 26)
        Me._9intermediate_wrap_up.TabIndex = 8
        Me._9intermediate_wrap_up.TabStop = True
        Me._9intermediate_wrap_up.Text = "9. Intermediate Wrap Up"
        '
        '_8speed_drills
        '
        Me._8speed_drills.AutoSize = True
        Me._8speed_drills.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._8speed_drills.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._8speed_drills.LinkColor = System.Drawing.Color.Black
        Me._8speed_drills.Location = New System.Drawing.Point(88, 309)
        Me._8speed_drills.Name = "_8speed_drills"
        Me._8speed_drills.Size = New System.Drawing.Size(174, 26)
        Me._8speed_drills.TabIndex = 7
        Me._8speed_drills.TabStop = True
        Me._8speed_drills.Text = "8. Speed Drills"
        '
        '_7numbers_letters_numbers
        '
        Me._7numbers_letters_numbers.AutoSize = True
        Me._7numbers_letters_numbers.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._7numbers_letters_numbers.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._7numbers_letters_numbers.LinkColor = System.Drawing.Color.Black
        Me._7numbers_letters_numbers.Location = New System.Drawing.Point(88, 274)
        Me._7numbers_letters_numbers.Name = "_7numbers_letters_numbers"
        Me._7numbers_letters_numbers.Size = New System.Drawing.Size(330, 26)
        Me._7numbers_letters_numbers.TabIndex = 6
        Me._7numbers_letters_numbers.TabStop = True
        Me._7numbers_letters_numbers.Text = "7. Numbers Letters Numbers"
        '
        '_6most_common_english_word
        '
        Me._6most_common_english_word.AutoSize = True
        Me._6most_common_english_word.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._6most_common_english_word.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._6most_common_english_word.LinkColor = System.Drawing.Color.Black
        Me._6most_common_english_word.Location = New System.Drawing.Point(86, 232)
        Me._6most_common_english_word.Name = "_6most_common_english_word"
        Me._6most_common_english_word.Size = New System.Drawing.Size(363, 26)
        Me._6most_common_english_word.TabIndex = 5
        Me._6most_common_english_word.TabStop = True
        Me._6most_common_english_word.Text = "6. Most Common English Words"
        '
        '_5basic_punctuation
        '
        Me._5basic_punctuation.AutoSize = True
        Me._5basic_punctuation.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._5basic_punctuation.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._5basic_punctuation.LinkColor = System.Drawing.Color.Black
        Me._5basic_punctuation.Location = New System.Drawing.Point(88, 196)
        Me._5basic_punctuation.Name = "_5basic_punctuation"
        Me._5basic_punctuation.Size = New System.Drawing.Size(236, 26)
        Me._5basic_punctuation.TabIndex = 4
        Me._5basic_punctuation.TabStop = True
        Me._5basic_punctuation.Text = "5. Basic Punctuation"
        '
        '_4learn_to_burst_capital_word
        '
        Me._4learn_to_burst_capital_word.AutoSize = True
        Me._4learn_to_burst_capital_word.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._4learn_to_burst_capital_word.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._4learn_to_burst_capital_word.LinkColor = System.Drawing.Color.Black
        Me._4learn_to_burst_capital_word.Location = New System.Drawing.Point(86, 160)
        Me._4learn_to_burst_capital_word.Name = "_4learn_to_burst_capital_word"
        Me._4learn_to_burst_capital_word.Size = New System.Drawing.Size(365, 26)
        Me._4learn_to_burst_capital_word.TabIndex = 3
        Me._4learn_to_burst_capital_word.TabStop = True
        Me._4learn_to_burst_capital_word.Text = "4. Learn To Burst Capital Words"
        '
        '_3learn_to_burst_a_capital_letter
        '
        Me._3learn_to_burst_a_capital_letter.AutoSize = True
        Me._3learn_to_burst_a_capital_letter.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._3learn_to_burst_a_capital_letter.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._3learn_to_burst_a_capital_letter.LinkColor = System.Drawing.Color.Black
        Me._3learn_to_burst_a_capital_letter.Location = New System.Drawing.Point(86, 124)
        Me._3learn_to_burst_a_capital_letter.Name = "_3learn_to_burst_a_capital_letter"
        Me._3learn_to_burst_a_capital_letter.Size = New System.Drawing.Size(361, 26)
        Me._3learn_to_burst_a_capital_letter.TabIndex = 2
        Me._3learn_to_burst_a_capital_letter.TabStop = True
        Me._3learn_to_burst_a_capital_letter.Text = "3. Learn To Burst Capital Letter"
        '
        '_2alphabet_soup_N_Z_
        '
        Me._2alphabet_soup_N_Z_.AutoSize = True
        Me._2alphabet_soup_N_Z_.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._2alphabet_soup_N_Z_.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._2alphabet_soup_N_Z_.LinkColor = System.Drawing.Color.Black
        Me._2alphabet_soup_N_Z_.Location = New System.Drawing.Point(86, 86)
        Me._2alphabet_soup_N_Z_.Name = "_2alphabet_soup_N_Z_"
        Me._2alphabet_soup_N_Z_.Size = New System.Drawing.Size(265, 26)
        Me._2alphabet_soup_N_Z_.TabIndex = 1
        Me._2alphabet_soup_N_Z_.TabStop = True
        Me._2alphabet_soup_N_Z_.Text = "2. Alphabet Soup(N-Z)"
        '
        '_1alphabet_soup_A_M_
        '
        Me._1alphabet_soup_A_M_.AutoSize = True
        Me._1alphabet_soup_A_M_.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._1alphabet_soup_A_M_.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._1alphabet_soup_A_M_.LinkColor = System.Drawing.Color.Black
        Me._1alphabet_soup_A_M_.Location = New System.Drawing.Point(88, 51)
        Me._1alphabet_soup_A_M_.Name = "_1alphabet_soup_A_M_"
        Me._1alphabet_soup_A_M_.Size = New System.Drawing.Size(268, 26)
        Me._1alphabet_soup_A_M_.TabIndex = 0
        Me._1alphabet_soup_A_M_.TabStop = True
        Me._1alphabet_soup_A_M_.Text = "1. Alphabet Soup(A-M)"
        '
        'lession1
        '
        Me.lession1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.lession1.Controls.Add(Me._9begineer_wrap_up)
        Me.lession1.Controls.Add(Me._8easy_bottom_row_words)
        Me.lession1.Controls.Add(Me._7easy_top_row_words)
        Me.lession1.Controls.Add(Me._6easy_home__row_words)
        Me.lession1.Controls.Add(Me._5venturing_out)
        Me.lession1.Controls.Add(Me._4home_row_and_beyond)
        Me.lession1.Controls.Add(Me._3the_bottom_row_key)
        Me.lession1.Controls.Add(Me._2the_top_row_keys)
        Me.lession1.Controls.Add(Me._1the_home_row_keys)
        Me.lession1.ImageIndex = 0
        Me.lession1.Location = New System.Drawing.Point(4, 32)
        Me.lession1.Name = "lession1"
        Me.lession1.Padding = New System.Windows.Forms.Padding(3)
        Me.lession1.Size = New System.Drawing.Size(994, 950)
        Me.lession1.TabIndex = 0
        Me.lession1.Text = "Beginner Course"
        '
        '_9begineer_wrap_up
        '
        Me._9begineer_wrap_up.AutoSize = True
        Me._9begineer_wrap_up.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._9begineer_wrap_up.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._9begineer_wrap_up.LinkColor = System.Drawing.Color.Black
        Me._9begineer_wrap_up.Location = New System.Drawing.Point(90, 296)
        Me._9begineer_wrap_up.Name = "_9begineer_wrap_up"
        Me._9begineer_wrap_up.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._9begineer_wrap_up.Size = New System.Drawing.Size(252, 31)
        Me._9begineer_wrap_up.TabIndex = 8
        Me._9begineer_wrap_up.TabStop = True
        Me._9begineer_wrap_up.Text = "9. Beginner Wrap  Up"
        '
        '_8easy_bottom_row_words
        '
        Me._8easy_bottom_row_words.AutoSize = True
        Me._8easy_bottom_row_words.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._8easy_bottom_row_words.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._8easy_bottom_row_words.LinkColor = System.Drawing.Color.Black
        Me._8easy_bottom_row_words.Location = New System.Drawing.Point(89, 265)
        Me._8easy_bottom_row_words.Name = "_8easy_bottom_row_words"
        Me._8easy_bottom_row_words.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._8easy_bottom_row_words.Size = New System.Drawing.Size(312, 31)
        Me._8easy_bottom_row_words.TabIndex = 7
        Me._8easy_bottom_row_words.TabStop = True
        Me._8easy_bottom_row_words.Text = "8. Easy Bottom Row Words"
        '
        '_7easy_top_row_words
        '
        Me._7easy_top_row_words.AutoSize = True
        Me._7easy_top_row_words.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._7easy_top_row_words.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._7easy_top_row_words.LinkColor = System.Drawing.Color.Black
        Me._7easy_top_row_words.Location = New System.Drawing.Point(90, 234)
        Me._7easy_top_row_words.Name = "_7easy_top_row_words"
        Me._7easy_top_row_words.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._7easy_top_row_words.Size = New System.Drawing.Size(273, 31)
        Me._7easy_top_row_words.TabIndex = 6
        Me._7easy_top_row_words.TabStop = True
        Me._7easy_top_row_words.Text = "7. Easy Top Row Words"
        '
        '_6easy_home__row_words
        '
        Me._6easy_home__row_words.AutoSize = True
        Me._6easy_home__row_words.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._6easy_home__row_words.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._6easy_home__row_words.LinkColor = System.Drawing.Color.Black
        Me._6easy_home__row_words.Location = New System.Drawing.Point(89, 206)
        Me._6easy_home__row_words.Name = "_6easy_home__row_words"
        Me._6easy_home__row_words.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._6easy_home__row_words.Size = New System.Drawing.Size(296, 31)
        Me._6easy_home__row_words.TabIndex = 5
        Me._6easy_home__row_words.TabStop = True
        Me._6easy_home__row_words.Text = "6. Easy Home Row Words"
        '
        '_5venturing_out
        '
        Me._5venturing_out.AutoSize = True
        Me._5venturing_out.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._5venturing_out.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._5venturing_out.LinkColor = System.Drawing.Color.Black
        Me._5venturing_out.Location = New System.Drawing.Point(90, 175)
        Me._5venturing_out.Name = "_5venturing_out"
        Me._5venturing_out.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._5venturing_out.Size = New System.Drawing.Size(198, 31)
        Me._5venturing_out.TabIndex = 4
        Me._5venturing_out.TabStop = True
        Me._5venturing_out.Text = "5. Venturing Out"
        '
        '_4home_row_and_beyond
        '
        Me._4home_row_and_beyond.AutoSize = True
        Me._4home_row_and_beyond.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._4home_row_and_beyond.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._4home_row_and_beyond.LinkColor = System.Drawing.Color.Black
        Me._4home_row_and_beyond.Location = New System.Drawing.Point(88, 144)
        Me._4home_row_and_beyond.Name = "_4home_row_and_beyond"
        Me._4home_row_and_beyond.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._4home_row_and_beyond.Size = New System.Drawing.Size(301, 31)
        Me._4home_row_and_beyond.TabIndex = 3
        Me._4home_row_and_beyond.TabStop = True
        Me._4home_row_and_beyond.Text = "4. Home Row And Beyond"
        '
        '_3the_bottom_row_key
        '
        Me._3the_bottom_row_key.AutoSize = True
        Me._3the_bottom_row_key.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._3the_bottom_row_key.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._3the_bottom_row_key.LinkColor = System.Drawing.Color.Black
        Me._3the_bottom_row_key.Location = New System.Drawing.Point(90, 113)
        Me._3the_bottom_row_key.Name = "_3the_bottom_row_key"
        Me._3the_bottom_row_key.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._3the_bottom_row_key.Size = New System.Drawing.Size(274, 31)
        Me._3the_bottom_row_key.TabIndex = 2
        Me._3the_bottom_row_key.TabStop = True
        Me._3the_bottom_row_key.Text = "3. The Bottom Row Key"
        '
        '_2the_top_row_keys
        '
        Me._2the_top_row_keys.AutoSize = True
        Me._2the_top_row_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._2the_top_row_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._2the_top_row_keys.LinkColor = System.Drawing.Color.Black
        Me._2the_top_row_keys.Location = New System.Drawing.Point(89, 82)
        Me._2the_top_row_keys.Name = "_2the_top_row_keys"
        Me._2the_top_row_keys.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._2the_top_row_keys.Size = New System.Drawing.Size(235, 31)
        Me._2the_top_row_keys.TabIndex = 1
        Me._2the_top_row_keys.TabStop = True
        Me._2the_top_row_keys.Text = "2. The Top Row Key"
        '
        '_1the_home_row_keys
        '
        Me._1the_home_row_keys.AutoSize = True
        Me._1the_home_row_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._1the_home_row_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._1the_home_row_keys.LinkColor = System.Drawing.Color.Black
        Me._1the_home_row_keys.Location = New System.Drawing.Point(88, 51)
        Me._1the_home_row_keys.Name = "_1the_home_row_keys"
        Me._1the_home_row_keys.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me._1the_home_row_keys.Size = New System.Drawing.Size(258, 31)
        Me._1the_home_row_keys.TabIndex = 0
        Me._1the_home_row_keys.TabStop = True
        Me._1the_home_row_keys.Text = "1. The Home Row Key"
        '
        'lession5
        '
        Me.lession5.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.lession5.Controls.Add(Me.Button1)
        Me.lession5.Controls.Add(Me.Label1)
        Me.lession5.Controls.Add(Me.Button2)
        Me.lession5.Controls.Add(Me.Panel1)
        Me.lession5.ImageIndex = 0
        Me.lession5.Location = New System.Drawing.Point(4, 32)
        Me.lession5.Name = "lession5"
        Me.lession5.Padding = New System.Windows.Forms.Padding(3)
        Me.lession5.Size = New System.Drawing.Size(994, 950)
        Me.lession5.TabIndex = 4
        Me.lession5.Text = "Instruction"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(118, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button1.FlatAppearance.BorderSize = 2
        Me.Button1.Location = New System.Drawing.Point(100, 885)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(106, 43)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Previous"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 29)
        Me.Label1.TabIndex = 8
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(118, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Button2.FlatAppearance.BorderSize = 2
        Me.Button2.Location = New System.Drawing.Point(751, 885)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(106, 43)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Next"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel1.Location = New System.Drawing.Point(9, 41)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(982, 829)
        Me.Panel1.TabIndex = 7
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.lession5)
        Me.TabControl1.Controls.Add(Me.lession1)
        Me.TabControl1.Controls.Add(Me.Lession2)
        Me.TabControl1.Controls.Add(Me.Lession3)
        Me.TabControl1.Controls.Add(Me.Lession4)
        Me.TabControl1.Controls.Add(Me.lession6)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.ImageList = Me.ImageList1
        Me.TabControl1.Location = New System.Drawing.Point(134, 9)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1002, 986)
        Me.TabControl1.TabIndex = 1
        '
        'lession6
        '
        Me.lession6.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.lession6.Controls.Add(Me.Button3)
        Me.lession6.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lession6.ImageIndex = 0
        Me.lession6.Location = New System.Drawing.Point(4, 32)
        Me.lession6.Name = "lession6"
        Me.lession6.Padding = New System.Windows.Forms.Padding(3)
        Me.lession6.Size = New System.Drawing.Size(994, 950)
        Me.lession6.TabIndex = 5
        Me.lession6.Text = "Switch to hindi typing"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(118, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button3.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(619, 380)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(195, 71)
        Me.Button3.TabIndex = 0
        Me.Button3.Text = "Switch to Hindi Typing "
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(118, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1235, 746)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Instruction & Exercises"
        Me.Lession4.ResumeLayout(False)
        Me.Lession4.PerformLayout()
        Me.Lession3.ResumeLayout(False)
        Me.Lession3.PerformLayout()
        Me.Lession2.ResumeLayout(False)
        Me.Lession2.PerformLayout()
        Me.lession1.ResumeLayout(False)
        Me.lession1.PerformLayout()
        Me.lession5.ResumeLayout(False)
        Me.lession5.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.lession6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Lession4 As System.Windows.Forms.TabPage
    Friend WithEvents _5Romeo___Juliet_Act_1__Scene_1 As System.Windows.Forms.LinkLabel
    Friend WithEvents _4The_Devil_in_the_Belfry As System.Windows.Forms.LinkLabel
    Friend WithEvents _3Babes_in_the_Jungle As System.Windows.Forms.LinkLabel
    Friend WithEvents _2The_Childs_Story As System.Windows.Forms.LinkLabel
    Friend WithEvents _1The_Californians_Tale As System.Windows.Forms.LinkLabel
    Friend WithEvents Lession3 As System.Windows.Forms.TabPage
    Friend WithEvents _5advance_wrap_up As System.Windows.Forms.LinkLabel
    Friend WithEvents _4accuracy_drills As System.Windows.Forms.LinkLabel
    Friend WithEvents _3symbol_and_advance_punctuation As System.Windows.Forms.LinkLabel
    Friend WithEvents _2skil_builder As System.Windows.Forms.LinkLabel
    Friend WithEvents _1keyboard_quaderents As System.Windows.Forms.LinkLabel
    Friend WithEvents Lession2 As System.Windows.Forms.TabPage
    Friend WithEvents _9intermediate_wrap_up As System.Windows.Forms.LinkLabel
    Friend WithEvents _8speed_drills As System.Windows.Forms.LinkLabel
    Friend WithEvents _7numbers_letters_numbers As System.Windows.Forms.LinkLabel
    Friend WithEvents _6most_common_english_word As System.Windows.Forms.LinkLabel
    Friend WithEvents _5basic_punctuation As System.Windows.Forms.LinkLabel
    Friend WithEvents _4learn_to_burst_capital_word As System.Windows.Forms.LinkLabel
    Friend WithEvents _3learn_to_burst_a_capital_letter As System.Windows.Forms.LinkLabel
    Friend WithEvents _2alphabet_soup_N_Z_ As System.Windows.Forms.LinkLabel
    Friend WithEvents _1alphabet_soup_A_M_ As System.Windows.Forms.LinkLabel
    Friend WithEvents lession1 As System.Windows.Forms.TabPage
    Friend WithEvents _9begineer_wrap_up As System.Windows.Forms.LinkLabel
    Friend WithEvents _8easy_bottom_row_words As System.Windows.Forms.LinkLabel
    Friend WithEvents _7easy_top_row_words As System.Windows.Forms.LinkLabel
    Friend WithEvents _6easy_home__row_words As System.Windows.Forms.LinkLabel
    Friend WithEvents _5venturing_out As System.Windows.Forms.LinkLabel
    Friend WithEvents _4home_row_and_beyond As System.Windows.Forms.LinkLabel
    Friend WithEvents _3the_bottom_row_key As System.Windows.Forms.LinkLabel
    Friend WithEvents _2the_top_row_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents _1the_home_row_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents lession5 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents lession6 As System.Windows.Forms.TabPage
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button

End Class
End Namespace

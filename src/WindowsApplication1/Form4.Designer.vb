Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.lession1 = New System.Windows.Forms.TabPage()
        Me._1hindi_home_row_keys = New System.Windows.Forms.LinkLabel()
        Me._2hindi_top_row_keys = New System.Windows.Forms.LinkLabel()
        Me._3hindi_bottom_row_keys = New System.Windows.Forms.LinkLabel()
        Me._4hindi_shift_keys = New System.Windows.Forms.LinkLabel()
        Me._5hindi_words_and_alt_codes = New System.Windows.Forms.LinkLabel()
        Me.TabControl1.SuspendLayout()
        Me.lession1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.lession1)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(134, 9)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1002, 600)
        Me.TabControl1.TabIndex = 0
        '
        'lession1
        '
        Me.lession1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.lession1.Controls.Add(Me._1hindi_home_row_keys)
        Me.lession1.Controls.Add(Me._2hindi_top_row_keys)
        Me.lession1.Controls.Add(Me._3hindi_bottom_row_keys)
        Me.lession1.Controls.Add(Me._4hindi_shift_keys)
        Me.lession1.Controls.Add(Me._5hindi_words_and_alt_codes)
        Me.lession1.Location = New System.Drawing.Point(4, 29)
        Me.lession1.Name = "lession1"
        Me.lession1.Padding = New System.Windows.Forms.Padding(3)
        Me.lession1.Size = New System.Drawing.Size(994, 567)
        Me.lession1.TabIndex = 0
        Me.lession1.Text = "Hindi Typing Course (Kruti Dev)"
        '
        '_1hindi_home_row_keys
        '
        Me._1hindi_home_row_keys.AutoSize = True
        Me._1hindi_home_row_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._1hindi_home_row_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._1hindi_home_row_keys.LinkColor = System.Drawing.Color.Black
        Me._1hindi_home_row_keys.Location = New System.Drawing.Point(89, 71)
        Me._1hindi_home_row_keys.Name = "_1hindi_home_row_keys"
        Me._1hindi_home_row_keys.Size = New System.Drawing.Size(360, 26)
        Me._1hindi_home_row_keys.TabIndex = 0
        Me._1hindi_home_row_keys.TabStop = True
        Me._1hindi_home_row_keys.Text = "1. Home row keys"
        '
        '_2hindi_top_row_keys
        '
        Me._2hindi_top_row_keys.AutoSize = True
        Me._2hindi_top_row_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._2hindi_top_row_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._2hindi_top_row_keys.LinkColor = System.Drawing.Color.Black
        Me._2hindi_top_row_keys.Location = New System.Drawing.Point(89, 131)
        Me._2hindi_top_row_keys.Name = "_2hindi_top_row_keys"
        Me._2hindi_top_row_keys.Size = New System.Drawing.Size(360, 26)
        Me._2hindi_top_row_keys.TabIndex = 1
        Me._2hindi_top_row_keys.TabStop = True
        Me._2hindi_top_row_keys.Text = "2. Top row keys"
        '
        '_3hindi_bottom_row_keys
        '
        Me._3hindi_bottom_row_keys.AutoSize = True
        Me._3hindi_bottom_row_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._3hindi_bottom_row_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._3hindi_bottom_row_keys.LinkColor = System.Drawing.Color.Black
        Me._3hindi_bottom_row_keys.Location = New System.Drawing.Point(89, 191)
        Me._3hindi_bottom_row_keys.Name = "_3hindi_bottom_row_keys"
        Me._3hindi_bottom_row_keys.Size = New System.Drawing.Size(360, 26)
        Me._3hindi_bottom_row_keys.TabIndex = 2
        Me._3hindi_bottom_row_keys.TabStop = True
        Me._3hindi_bottom_row_keys.Text = "3. Bottom row keys"
        '
        '_4hindi_shift_keys
        '
        Me._4hindi_shift_keys.AutoSize = True
        Me._4hindi_shift_keys.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._4hindi_shift_keys.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._4hindi_shift_keys.LinkColor = System.Drawing.Color.Black
        Me._4hindi_shift_keys.Location = New System.Drawing.Point(89, 251)
        Me._4hindi_shift_keys.Name = "_4hindi_shift_keys"
        Me._4hindi_shift_keys.Size = New System.Drawing.Size(360, 26)
        Me._4hindi_shift_keys.TabIndex = 3
        Me._4hindi_shift_keys.TabStop = True
        Me._4hindi_shift_keys.Text = "4. Shift keys"
        '
        '_5hindi_words_and_alt_codes
        '
        Me._5hindi_words_and_alt_codes.AutoSize = True
        Me._5hindi_words_and_alt_codes.Font = New System.Drawing.Font("Verdana", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._5hindi_words_and_alt_codes.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me._5hindi_words_and_alt_codes.LinkColor = System.Drawing.Color.Black
        Me._5hindi_words_and_alt_codes.Location = New System.Drawing.Point(89, 311)
        Me._5hindi_words_and_alt_codes.Name = "_5hindi_words_and_alt_codes"
        Me._5hindi_words_and_alt_codes.Size = New System.Drawing.Size(360, 26)
        Me._5hindi_words_and_alt_codes.TabIndex = 4
        Me._5hindi_words_and_alt_codes.TabStop = True
        Me._5hindi_words_and_alt_codes.Text = "5. Sentences and Alt codes"
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(118, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1235, 746)
        Me.Controls.Add(Me.TabControl1)
        Me.Name = "Form4"
        Me.Text = "Hindi Typing"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TabControl1.ResumeLayout(False)
        Me.lession1.ResumeLayout(False)
        Me.lession1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents lession1 As System.Windows.Forms.TabPage
    Friend WithEvents _1hindi_home_row_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents _2hindi_top_row_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents _3hindi_bottom_row_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents _4hindi_shift_keys As System.Windows.Forms.LinkLabel
    Friend WithEvents _5hindi_words_and_alt_codes As System.Windows.Forms.LinkLabel

End Class
End Namespace

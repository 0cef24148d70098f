Namespace WindowsApplication1
''' <summary>
''' Hindi course menu. Each lesson link opens form6 inside Form3 with the link's Name as the lesson
''' key; form6 shows TabControl1 again when it closes.
''' </summary>
Public Class Form4

    Private Sub Lesson_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _1hindi_home_row_keys.LinkClicked, _2hindi_top_row_keys.LinkClicked, _3hindi_bottom_row_keys.LinkClicked, _4hindi_shift_keys.LinkClicked, _5hindi_words_and_alt_codes.LinkClicked
        TabControl1.Hide()
        form6.MdiParent = Form3
        form6.TextBox1.Text = CType(sender, LinkLabel).Name
        form6.Show()
    End Sub
End Class
End Namespace

Namespace WindowsApplication1
''' <summary>
''' Start form and MDI container. Its chooser opens the English course menu (Form1) or the Hindi
''' course menu (Form4) inside it, and hides while that menu is open; Form1's Button3 shows it again.
''' </summary>
Public Class Form3

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Hide()
        Label2.Hide()
        RadioButton1.Hide()
        RadioButton2.Hide()
        If RadioButton1.Checked Then
            Form1.MdiParent = Me
            Form1.Show()
        Else
            Form4.MdiParent = Me
            Form4.Show()
        End If
    End Sub
End Class
End Namespace

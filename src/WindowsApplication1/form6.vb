' On load, the form loads a resource string named by the hidden text box's starting text into the
' rich text box, marks one character in pink, then calls highlighter and enable before going
' borderless and maximized.
Imports System.Threading
Namespace WindowsApplication1
Partial Public Class form6
    Inherits System.Windows.Forms.Form

    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    ''' <summary>
    ''' Index of the character to mark; it starts at zero, so the load marks the first character.
    ''' </summary>
    Dim i As Integer
    Private Sub form6_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ResizeFormClass.SubResize(Me, 75.7F, 68.1F)
        Me.Refresh()
        CenterToScreen()
        CheckForIllegalCrossThreadCalls = False
        RichTextBox1.Font = New Font("Kruti Dev 010", 20)
        TextBox1.Visible = False
        ' The text box's current text is used as the resource name, then replaced by that
        ' resource's string.
        TextBox1.Text = CStr(My.Resources.ResourceManager.GetObject(TextBox1.Text))
        RichTextBox1.Text = TextBox1.Text
        ' With i at 0, this selects one character starting at index 0, which the next line colours
        ' pink.
        RichTextBox1.Select(i, 1)
        RichTextBox1.SelectionBackColor = Color.Pink
        RichTextBox1.Focus()
        Label1.Text = "00"
        Call highlighter()
        Call enable()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' Sets both picture boxes to show no image.
    ''' </summary>
    Private Sub clearpicture()
        PictureBox1.Image = Nothing
        PictureBox2.Image = Nothing
    End Sub
End Class

End Namespace

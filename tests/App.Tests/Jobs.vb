''' <summary>One test a job of issue 2, through the program's own forms.</summary>
Public Class Jobs

    <Fact>
    Public Sub StartFormIsTheMdiChooser()
        Dim f3 = My.Forms.Form3
        f3.Show()
        Assert.True(f3.IsMdiContainer)
        Assert.True(f3.RadioButton1.Visible)
    End Sub
End Class

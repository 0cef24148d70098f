''' <summary>One test a job of the start form and Form1, through the program's own forms.</summary>
Public Class Jobs

    ' A fresh start form, shown, as the program starts; English is the chooser's first choice.
    Private Shared Function Start() As Form3
        ' Assigning Nothing to a My.Forms entry disposes the default instance, so the next read
        ' creates a new Form3.
        My.Forms.Form3 = Nothing
        My.Forms.Form3.Show()
        Return My.Forms.Form3
    End Function

    Private Shared Sub Tick(f As Form1)
        ' The handler is non-public, so it is invoked by reflection with Timer1 as the sender,
        ' just as the timer would call it.
        f.GetType().GetMethod("Timer1_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, {f.Timer1, EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StartShowsChooserAndEnglishOpensForm1MaximizedInside()
        Dim f3 = Start()
        Assert.True(f3.IsMdiContainer)
        Assert.True(f3.RadioButton1.Visible And f3.RadioButton2.Visible And f3.Label2.Visible)
        f3.Button1.PerformClick()
        Assert.Same(f3, My.Forms.Form1.MdiParent)
        Assert.True(My.Forms.Form1.Visible)
        Assert.Equal(FormWindowState.Maximized, My.Forms.Form1.WindowState)
        Assert.False(f3.Button1.Visible)
    End Sub

    <Fact>
    Public Sub InstructionSlideshowEndsWithStartOpeningBeginnerCourse()
        Start().Button1.PerformClick()
        Dim f = My.Forms.Form1
        Tick(f)
        Dim pages As New List(Of String) From {f.Label1.Text}
        ' Button2 moves forward and Button1 moves back, with a tick after each click so Label1
        ' shows the new page.
        For Each b In {f.Button2, f.Button1, f.Button2, f.Button2, f.Button2, f.Button2, f.Button1, f.Button2}
            b.PerformClick()
            Tick(f)
            pages.Add(f.Label1.Text)
        Next
        Assert.Equal({"Basic Tips", "Finger Position", "Basic Tips", "Finger Position", "Pressing Buttons", "Learning Tips", "Ready To Start", "Learning Tips", "Ready To Start"}, pages)
        Assert.Equal("Start", f.Button2.Text)
        For Each b In {f.Button1, f.Button2}
            ' On the last page both buttons must sit fully inside lession5's client area.
            Assert.True(b.Visible And f.lession5.ClientRectangle.Contains(b.Bounds))
        Next
        Assert.Same(f.lession5, f.TabControl1.SelectedTab)
        ' Button2, now labelled "Start", selects the first course tab.
        f.Button2.PerformClick()
        Assert.Same(f.lession1, f.TabControl1.SelectedTab)
    End Sub

    <Fact>
    Public Sub CourseTabsListLinksAndSwitchReturnsToChooser()
        Dim f3 = Start()
        f3.Button1.PerformClick()
        Dim f = My.Forms.Form1
        Assert.Equal({9, 9, 5, 5}, {f.lession1, f.Lession2, f.Lession3, f.Lession4}.Select(Function(p) p.Controls.OfType(Of LinkLabel).Count()))
        f.TabControl1.SelectedTab = f.lession6
        ' Button3 on lession6 disposes Form1 and makes the chooser's controls visible again.
        f.Button3.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.True(f3.Button1.Visible And f3.Label2.Visible And f3.RadioButton1.Visible And f3.RadioButton2.Visible)
    End Sub
End Class

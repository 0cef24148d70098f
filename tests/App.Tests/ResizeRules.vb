''' <summary>ResizeFormClass.SubResize's rule, on plain forms.</summary>
Public Class ResizeRules

    <Fact>
    Public Sub ScalesFormAndControlsOnceFromWhatTheyHadWhenFirstMet()
        Using f As New Form With {.Size = New Size(400, 300)}
            Dim b As New Button With {.Bounds = New Rectangle(100, 50, 80, 40), .Font = New Font("Verdana", 20)}
            Dim p As New Panel, inner As New Label
            p.Controls.Add(inner)
            f.Controls.AddRange({b, p})
            Dim a = Screen.FromControl(f).WorkingArea
            ' The arguments 50 and 40 are percentages of the screen's working area, here applied
            ' to width and height.
            Dim target As New Size(CInt(a.Width * 0.5), CInt(a.Height * 0.4))
            Dim sx = CSng(target.Width / 400), sy = CSng(target.Height / 300)
            ResizeFormClass.SubResize(f, 50, 40)
            ' A second call gives the same result, since sizes come from what each control had
            ' when it was first met, not from its current size.
            ResizeFormClass.SubResize(f, 50, 40)
            Dim later As New Button With {.Bounds = New Rectangle(200, 100, 40, 20)}
            f.Controls.Add(later)
            ' A control added later is scaled from its own first-seen bounds.
            ResizeFormClass.SubResize(f, 50, 40)
            Assert.Equal(target, f.Size)
            Assert.Equal(New Rectangle(CInt(100 * sx), CInt(50 * sy), CInt(80 * sx), CInt(40 * sy)), b.Bounds)
            Assert.Equal(New Rectangle(CInt(200 * sx), CInt(100 * sy), CInt(40 * sx), CInt(20 * sy)), later.Bounds)
            ' Fonts scale by the smaller of the two ratios.
            Assert.Equal(20 * Math.Min(sx, sy), b.Font.SizeInPoints, 2)
            Assert.Equal(f.Font.SizeInPoints * Math.Min(sx, sy), p.Font.SizeInPoints, 2)
            ' The label inherits its parent panel's font.
            Assert.Equal(p.Font, inner.Font)
        End Using
    End Sub

    <Fact>
    Public Sub ControlCrossingItsParentsEdgeMovesInsideInFrontOrShrinks()
        Using f As New Form With {.Size = New Size(400, 300)}
            Dim p As New Panel With {.Bounds = New Rectangle(0, 0, 200, 100)}
            Dim below As New Button With {.Bounds = New Rectangle(10, 150, 50, 20)}
            Dim tall As New Panel With {.Bounds = New Rectangle(5, 20, 100, 500)}
            p.Controls.AddRange({tall, below})
            f.Controls.Add(p)
            ResizeFormClass.SubResize(f, 50, 40)
            ' A child that lies below its parent's client area is moved up so its bottom meets the
            ' edge, and it is brought to the front at index 0.
            Assert.Equal(p.ClientSize.Height, below.Bottom)
            Assert.Equal(0, p.Controls.GetChildIndex(below))
            ' A child taller than its parent is shrunk to end at the bottom edge instead, and its
            ' top is kept inside.
            Assert.Equal(p.ClientSize.Height, tall.Bottom)
            Assert.True(tall.Top > 0)
        End Using
    End Sub
End Class

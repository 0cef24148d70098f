Namespace WindowsApplication1
''' <summary>
''' Fits a form to the screen it runs on. SubResize makes the form WindowWidth and WindowHeight
''' percent of the screen's working area and scales every control in it by the same factors: its
''' location, size and (where it does not take it from its container) font. A control that would
''' then cross its parent's edge moves back inside, in front of its neighbours, or, when larger
''' than the room left, shrinks to it, so nothing lands out of sight or out of reach. Each control
''' is scaled from what it had when SubResize first met it, and the factors come from the form's
''' size at its first call, so a later call with the same arguments leaves the scaled controls as
''' they are and scales only the ones added since.
''' </summary>
Public Class ResizeFormClass
    Private Class Original
        Public Bounds As Rectangle
        ' 0 where the control takes its font from its parent, a container that scales its own.
        Public FontSize As Single
    End Class

    Private Shared ReadOnly Originals As New System.Runtime.CompilerServices.ConditionalWeakTable(Of Control, Original)

    Public Shared Sub SubResize(ByVal F As Form, ByVal WindowWidth As Single, ByVal WindowHeight As Single)
        Dim area As Rectangle = Screen.FromControl(F).WorkingArea
        Dim target As New Size(CInt(area.Width * WindowWidth / 100), CInt(area.Height * WindowHeight / 100))
        Dim design As Original = Originals.GetValue(F, Function(k) New Original With {.Bounds = k.Bounds})
        Dim sx As Single = CSng(target.Width / design.Bounds.Width)
        Dim sy As Single = CSng(target.Height / design.Bounds.Height)
        ' Every control is met before any is changed, as a parent's new font would pass to its children.
        ' The form's own font stays, as a new one would scale the form again (AutoScaleMode.Font), so
        ' the controls straight on it scale theirs.
        Remember(F)
        If F.WindowState = FormWindowState.Normal Then F.Size = target
        ScaleControls(F, sx, sy)
    End Sub

    Private Shared Sub Remember(ByVal parent As Control)
        For Each c As Control In parent.Controls
            Originals.GetValue(c, Function(k) New Original With {.Bounds = k.Bounds, .FontSize = If(TypeOf parent IsNot Form AndAlso k.Font.Equals(parent.Font), 0, k.Font.SizeInPoints)})
            Remember(c)
        Next
    End Sub

    Private Shared Sub ScaleControls(ByVal parent As Control, ByVal sx As Single, ByVal sy As Single)
        ' A copy, as BringToFront reorders parent.Controls.
        For Each c As Control In parent.Controls.Cast(Of Control)().ToArray()
            Dim o As Original = Nothing
            Originals.TryGetValue(c, o)
            Dim x As Integer = CInt(o.Bounds.X * sx), w As Integer = CInt(o.Bounds.Width * sx)
            Dim y As Integer = CInt(o.Bounds.Y * sy), h As Integer = CInt(o.Bounds.Height * sy)
            Dim moved As Boolean = Fit(x, w, parent.ClientSize.Width) Or Fit(y, h, parent.ClientSize.Height)
            c.Bounds = New Rectangle(x, y, w, h)
            If moved Then c.BringToFront()
            If o.FontSize > 0 Then c.Font = New Font(c.Font.FontFamily, o.FontSize * Math.Min(sx, sy), c.Font.Style)
            ScaleControls(c, sx, sy)
        Next
    End Sub

    ' True where the control had to move back inside.
    Private Shared Function Fit(ByRef position As Integer, ByRef length As Integer, ByVal room As Integer) As Boolean
        If position + length <= room Then Return False
        If length > room Then
            length = Math.Max(room - position, 0)
            Return False
        End If
        position = room - length
        Return True
    End Function
End Class
End Namespace

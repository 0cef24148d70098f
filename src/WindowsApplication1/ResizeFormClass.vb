Namespace WindowsApplication1
''' <summary>
''' Scales a form's controls for the screen it runs on. (placeholder, rule worked out below)
''' </summary>
Public Class ResizeFormClass
    Public Shared Sub SubResize(ByVal F As Form, ByVal WindowWidth As Single, ByVal WindowHeight As Single)
    End Sub
End Class
End Namespace

Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The project's strongly typed resources (My Project\Resources.resx): the finger images, and
    '''   the lesson texts read by name through ResourceManager.GetObject.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Image(ByVal name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property cross() As Global.System.Drawing.Bitmap
            Get
                Return Image("cross")
            End Get
        End Property

        Friend ReadOnly Property cs1() As Global.System.Drawing.Bitmap
            Get
                Return Image("cs1")
            End Get
        End Property

        Friend ReadOnly Property cs2() As Global.System.Drawing.Bitmap
            Get
                Return Image("cs2")
            End Get
        End Property

        Friend ReadOnly Property left1() As Global.System.Drawing.Bitmap
            Get
                Return Image("left1")
            End Get
        End Property

        Friend ReadOnly Property left2() As Global.System.Drawing.Bitmap
            Get
                Return Image("left2")
            End Get
        End Property

        Friend ReadOnly Property left3() As Global.System.Drawing.Bitmap
            Get
                Return Image("left3")
            End Get
        End Property

        Friend ReadOnly Property left4() As Global.System.Drawing.Bitmap
            Get
                Return Image("left4")
            End Get
        End Property

        Friend ReadOnly Property left5() As Global.System.Drawing.Bitmap
            Get
                Return Image("left5")
            End Get
        End Property

        Friend ReadOnly Property right1() As Global.System.Drawing.Bitmap
            Get
                Return Image("right1")
            End Get
        End Property

        Friend ReadOnly Property right2() As Global.System.Drawing.Bitmap
            Get
                Return Image("right2")
            End Get
        End Property

        Friend ReadOnly Property right3() As Global.System.Drawing.Bitmap
            Get
                Return Image("right3")
            End Get
        End Property

        Friend ReadOnly Property right4() As Global.System.Drawing.Bitmap
            Get
                Return Image("right4")
            End Get
        End Property

        Friend ReadOnly Property right5() As Global.System.Drawing.Bitmap
            Get
                Return Image("right5")
            End Get
        End Property

        Friend ReadOnly Property fingerposition() As Global.System.Drawing.Bitmap
            Get
                Return Image("fingerposition")
            End Get
        End Property

        Friend ReadOnly Property nextfinger() As Global.System.Drawing.Bitmap
            Get
                Return Image("nextfinger")
            End Get
        End Property
    End Module
End Namespace

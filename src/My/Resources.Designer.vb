Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's resources: the empty chart backgrounds and the messages.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("renraRo.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property scale_h() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("scale_h"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property scale_m() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("scale_m"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace

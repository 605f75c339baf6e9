Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of My/Resources.resx, read from this assembly.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WelmeVo.API.NET.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Private Function Imagen(ByVal Nombre As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(Nombre), Global.System.Drawing.Bitmap)
        End Function

        Friend ReadOnly Property btnTouchNegro() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("btnTouchNegro")
            End Get
        End Property

        Friend ReadOnly Property btnTouchNegroPres() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("btnTouchNegroPres")
            End Get
        End Property

        Friend ReadOnly Property btnTouchNegroLargo() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("btnTouchNegroLargo")
            End Get
        End Property

        Friend ReadOnly Property btnTouchNegroLargoPres() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("btnTouchNegroLargoPres")
            End Get
        End Property

        Friend ReadOnly Property FlechaArriba() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("FlechaArriba")
            End Get
        End Property

        Friend ReadOnly Property FlechaAbajo() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("FlechaAbajo")
            End Get
        End Property

        Friend ReadOnly Property Spinner_normal_Medio1() As Global.System.Drawing.Bitmap
            Get
                Return Imagen("Spinner_normal_Medio1")
            End Get
        End Property
    End Module
End Namespace

' Represents the FPOS device's reply to the image download operation and carries no data besides
' its message type. New still checks that the type the base class reads from the reply equals
' TIPO_MENSAJE, and throws otherwise. CargarRespuesta has an empty body, so nothing from the reply
' text is kept.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpDescargarImagenFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarImagen

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpDescargarImagenFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpDescargarImagenFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPDescargarImagen
            End Get
        End Property

        ''' <summary>
        ''' Takes no action, so the reply text passed in is discarded once New returns.
        ''' </summary>
        Public Sub CargarRespuesta(ByVal Msg As String)

        End Sub

    End Class
End Namespace

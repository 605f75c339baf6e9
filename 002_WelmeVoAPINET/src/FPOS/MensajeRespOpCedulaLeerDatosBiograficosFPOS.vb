' Turns a reply text from the FPOS device for the biographic-data read into an object holding the
' reply's DATO field. The constructor first checks that the message type the base class reads from
' the text equals TIPO_MENSAJE. Only then does it pass the same text to CargarRespuesta, which
' splits it into named fields and copies DATO into Dato.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpCedulaLeerDatosBiograficosFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaDatosBiograficos

        Public Property Dato As String

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpCedulaLeerDatosBiograficosFPOS.TIPO_MENSAJE) Then
                ' A type mismatch aborts construction, so no object exists whose Dato came from an
                ' unchecked reply; the message carries the expected type name and the raw text.
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpCedulaLeerDatosBiograficosFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaDatosBiograficos
            End Get
        End Property

        ''' <summary>
        ''' Because this is public, a later call overwrites Dato, but such a call skips the type
        ''' check that New makes.
        ''' </summary>
        Public Sub CargarRespuesta(ByVal Msg As String)
            Dim Parametros As Dictionary(Of String, String) =
                Me.ObtenerCamposMensaje(Msg)

            '*******************************************************************
            'Cargar De Parámetros
            '*******************************************************************
            Me.Dato = Me.ObtenerValorCampo(Parametros, "DATO")
            '*******************************************************************
        End Sub

    End Class
End Namespace

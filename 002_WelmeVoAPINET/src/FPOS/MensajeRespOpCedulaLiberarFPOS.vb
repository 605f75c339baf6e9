' Represents the FPOS device's reply to the release operation and keeps its DATO field as text in
' Dato. Construction happens in two steps. The type the base class reads from the reply must match
' TIPO_MENSAJE, or an Exception is thrown. Only then does CargarRespuesta parse the fields and
' copy DATO.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpCedulaLiberarFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLiberar

        Public Property Dato As String

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpCedulaLiberarFPOS.TIPO_MENSAJE) Then
                ' This is a plain System.Exception, so callers can tell this failure from others
                ' only by its message, not by its type.
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpCedulaLiberarFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                ' Returns the literal enum member rather than TIPO_MENSAJE, so the two are kept in
                ' step by hand.
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPCedulaLiberar
            End Get
        End Property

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

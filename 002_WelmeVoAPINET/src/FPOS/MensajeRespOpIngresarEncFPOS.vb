' Holds the FPOS device's reply to the Enc entry request and converts its DATO field to an Integer
' in DatoIngresado. New checks the reply's type against TIPO_MENSAJE and throws on a mismatch.
' CargarRespuesta then parses the fields, so a failed conversion also surfaces from the
' constructor.
Imports WelmeVo.API.NET.FPOS
Imports WelmeVo.API.NET.IGUIController

Namespace FPOS
    Friend Class MensajeRespOpIngresarEncFPOS
        Inherits absMensajeRecibidoDesdeFPOS

        Const TIPO_MENSAJE As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS = TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarEnc

        Public Property DatoIngresado As Integer

        Public Sub New(ByVal strRespuesta As String)
            ' Chequear que el Mensaje recibido se corresponde con la respuesta generada por este objeto
            If Not (absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = MensajeRespOpIngresarEncFPOS.TIPO_MENSAJE) Then
                Throw New Exception("Error al crear mensaje del tipo " & MensajeRespOpIngresarEncFPOS.TIPO_MENSAJE.ToString & " con respuesta: " & strRespuesta)
            End If

            'Cargar Respuesta
            Me.CargarRespuesta(strRespuesta)
        End Sub

        Public Overrides ReadOnly Property TipoMensajeRecibido As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
            Get
                Return TipoMensajeRecibidoDesdePOS.RespuestaOPIngresarEnc
            End Get
        End Property

        Public Sub CargarRespuesta(ByVal Msg As String)
            Dim Parametros As Dictionary(Of String, String) =
                Me.ObtenerCamposMensaje(Msg)

            '*******************************************************************
            'Cargar De Parámetros
            '*******************************************************************
            Me.DatoIngresado = CInt(Me.ObtenerValorCampo(Parametros, "DATO"))
            '*******************************************************************
        End Sub

    End Class
End Namespace

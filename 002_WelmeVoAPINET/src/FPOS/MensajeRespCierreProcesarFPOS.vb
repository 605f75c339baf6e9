' Wraps a close-processing reply from the device. The constructor keeps the text in Msg only for
' type RespuestaProcesarCierre and throws otherwise. CargarRespuestaEnTransaccion parses Msg and
' copies CODRESP, MSGRESP and TOKEN into the transaction as "ALN" values.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespCierreProcesarFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			' Any other message type throws, so every constructed instance holds a reply of this
			' type for the later parse.
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarCierre.ToString & " con respuesta: " & strRespuesta)
			End If
		End Sub

		Public Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
			Get
				Return TIPO_MENSAJE
			End Get
		End Property

		Public Sub CargarRespuestaEnTransaccion(ByVal objTrn As ITransaccion)
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			objTrn.SetearValorCampo("CODRESP", ObtenerValorCampo(Campos, "CODRESP"), False, "ALN")
			objTrn.SetearValorCampo("MSGRESP", ObtenerValorCampo(Campos, "MSGRESP"), False, "ALN")
			objTrn.SetearValorCampo("TOKEN", ObtenerValorCampo(Campos, "TOKEN"), False, "ALN")
		End Sub
	End Class
End Namespace

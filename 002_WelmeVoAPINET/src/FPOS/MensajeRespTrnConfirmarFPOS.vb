' Wraps a transaction-confirmation reply from the device. The constructor accepts only
' RespuestaConfirmarTrn text and throws on any other type. CargarRespuestaEnTransaccion parses the
' stored text and copies CODRESP and MSGRESP into the transaction as "ALN" values.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespTrnConfirmarFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			' Only the type check runs here; the fields are parsed later, each time
			' CargarRespuestaEnTransaccion is called.
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn Then
				Msg = strRespuesta
			Else
				' The error text holds the expected type name and the full received reply.
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConfirmarTrn.ToString & " con respuesta: " & strRespuesta)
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
		End Sub
	End Class
End Namespace

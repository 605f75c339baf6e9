' Wraps the reply to a return-card request. The constructor accepts only
' RespuestaRetornarTarjetaTrn text. CargarRespuestaEnTransaccion copies CODRESP and MSGRESP into
' the transaction and loads the TRJRSPXML card data only when that field has content.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespTrnRetornarTarjetaFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			' Other types throw, so a usable instance always holds this reply type.
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaRetornarTarjetaTrn.ToString & " con respuesta: " & strRespuesta)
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

			'Devuelve la tarjeta si fue leida por comunicaciones del kiosco
			Dim strDatosTarjeta As String = ObtenerValorCampo(Campos, "TRJRSPXML")
			' A blank or whitespace-only TRJRSPXML skips CargarTransaccionByXML entirely, so this
			' method loads no card data in that case.
			If Trim(strDatosTarjeta) <> "" Then CargarTransaccionByXML(objTrn, strDatosTarjeta, "TRJRSPXML")
		End Sub
	End Class
End Namespace

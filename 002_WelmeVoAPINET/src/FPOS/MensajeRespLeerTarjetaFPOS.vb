' Wraps a card-read reply from the device. The constructor accepts only RespuestaLeerTarjeta text.
' CargarRespuestaEnTransaccion copies CODRESP and MSGRESP into the transaction and hands the
' MSRRSPXML field to CargarTransaccionByXML under that same node name.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespLeerTarjetaFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			' Other types throw, so a usable instance always holds a reply of this type.
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaLeerTarjeta.ToString & " con respuesta: " & strRespuesta)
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

			Dim strDatosTarjeta As String = ObtenerValorCampo(Campos, "MSRRSPXML")
			' The XML is passed on as read, even when the field is empty.
			CargarTransaccionByXML(objTrn, strDatosTarjeta, "MSRRSPXML")
		End Sub
	End Class
End Namespace

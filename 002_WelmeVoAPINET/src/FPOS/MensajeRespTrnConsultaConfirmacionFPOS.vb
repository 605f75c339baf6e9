' Wraps the reply to a query about whether a transaction was confirmed. The constructor keeps only
' RespuestaConsultaConfirmacionTrn text. CargarRespuestaEnTransaccion copies CODRESP and MSGRESP
' into the transaction, and CONFIRMADA too when it is present.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespTrnConsultaConfirmacionFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			' Other types throw here, so the later parse can assume this reply type.
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaConsultaConfirmacionTrn.ToString & " con respuesta: " & strRespuesta)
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
			' A blank or absent CONFIRMADA leaves the transaction's CONFIRMADA value unset by this
			' method. When present, the value is stored as text ("ALN") and is not converted to
			' Boolean.
			If Trim(ObtenerValorCampo(Campos, "CONFIRMADA")) <> "" Then
				objTrn.SetearValorCampo("CONFIRMADA", ObtenerValorCampo(Campos, "CONFIRMADA"), False, "ALN")
			End If
		End Sub
	End Class
End Namespace

' Wraps the reply to a processed transaction and loads it into the transaction. The constructor
' keeps only RespuestaProcesarTrn text. CargarRespuestaEnTransaccion sets the code, message,
' acquirer code and approval flag. It then picks the XML node name from the transaction's own
' OPERACION value before passing the TRNRSPXML data to CargarTransaccionByXML.
Imports WelmeVo.API.NET.IPOS

Namespace FPOS
	Friend Class MensajeRespTrnProcesarFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaProcesarTrn.ToString & " con respuesta: " & strRespuesta)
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
			objTrn.SetearValorCampo("CODRESPADQ", ObtenerValorCampo(Campos, "CODRESPADQ"), False, "ALN")
			' APROBADA is converted with CBool and stored as "BLN"; empty text here throws
			' InvalidCastException.
			objTrn.SetearValorCampo("APROBADA", CBool(ObtenerValorCampo(Campos, "APROBADA")), False, "BLN")

			'Si se cargan los datos de la transaccion con datos devueltos por la adquirente
			Dim strDatosTrn As String = ObtenerValorCampo(Campos, "TRNRSPXML")

			'Se agrega validacion para llenar correctamente la informacion en la transaccion
			Dim objOperacion As Object = objTrn.ObtenerValorCampo("OPERACION")
			Dim strNodoXML As String = "TRNRSPXML"
			' The XML text always comes from the TRNRSPXML field; only the node name passed on
			' changes. It becomes COSRSPXML when OPERACION is "CONSULTASALDO" and stays TRNRSPXML
			' otherwise.
			If objOperacion = "CONSULTASALDO" Then strNodoXML = "COSRSPXML"
			CargarTransaccionByXML(objTrn, strDatosTrn, strNodoXML)
		End Sub
	End Class
End Namespace

' Turns an error reply from the device into an exception. The constructor accepts only
' RespuestaError text. LanzarExceptionConError parses that text and throws a PosException that
' carries the reply's message and code.
Namespace FPOS
	Friend Class MensajeRespErrorFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaError
		Dim Msg As String
		Public Sub New(ByVal strRespuesta As String)
			MyBase.New()
			Msg = ""
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaError Then
				Msg = strRespuesta
			Else
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaError.ToString & " con respuesta: " & strRespuesta)
			End If
		End Sub

		Public Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
			Get
				Return TIPO_MENSAJE
			End Get
		End Property

		Public Sub LanzarExceptionConError()
			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(Msg)
			' The message is trimmed, upper-cased and put after a line break, so " ok " becomes
			' NewLine & "OK". A non-numeric CODRESP makes CInt throw InvalidCastException instead
			' of PosException.
			Throw New IPOS.PosException(Environment.NewLine & Trim(ObtenerValorCampo(Campos, "MSGRESP")).ToString.ToUpper, CInt(ObtenerValorCampo(Campos, "CODRESP")))
		End Sub
	End Class
End Namespace

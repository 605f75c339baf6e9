' Parses a ping reply from the device straight into properties. The constructor rejects any other
' message type. It then reads CODRESP, MSGRESP, the RETARDO delay and the APIZLIB compression flag
' once, so later reads only use the stored properties.
Namespace FPOS
	Friend Class MensajeRespPingFPOS
		Inherits absMensajeRecibidoDesdeFPOS

		Private Const TIPO_MENSAJE = absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaPing
		Public Sub New(ByVal strRespuesta As String)
			If absMensajeRecibidoDesdeFPOS.GetTipoMensajeFromStr(strRespuesta) <> TIPO_MENSAJE Then
				Throw New Exception("Error al crear mensaje del tipo " & absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS.RespuestaPing.ToString & " con respuesta: " & strRespuesta)
			End If

			Dim Campos As Dictionary(Of String, String) = ObtenerCamposMensaje(strRespuesta)
			' There is no guard here: non-numeric or empty text makes CInt throw, so no object is
			' built.
			Me.CODRESP = CInt(ObtenerValorCampo(Campos, "CODRESP"))
			Me.MSGRESP = ObtenerValorCampo(Campos, "MSGRESP")
			Dim strRetardo As String = ObtenerValorCampo(Campos, "RETARDO")
			Dim strUsaCompresion As String = ObtenerValorCampo(Campos, "APIZLIB")

			' Empty or absent values fall back to 0 delay and no compression instead of reaching
			' CInt or CBool, which throw on empty text.
			If Not String.IsNullOrEmpty(strRetardo) Then
				Me.RETARDO = CInt(strRetardo)
			Else
				Me.RETARDO = 0
			End If

			If Not String.IsNullOrEmpty(strUsaCompresion) Then
				Me.USACOMPRESION = CBool(strUsaCompresion)
			Else
				Me.USACOMPRESION = False
			End If
		End Sub

		Public Overrides ReadOnly Property TipoMensajeRecibido() As absMensajeRecibidoDesdeFPOS.TipoMensajeRecibidoDesdePOS
			Get
				Return TIPO_MENSAJE
			End Get
		End Property

		Public Property CODRESP As Integer
		Public Property MSGRESP As String
		Public Property RETARDO As Integer
		Public Property USACOMPRESION As Boolean
	End Class
End Namespace
